Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the CashDrawers table.
    ''' </summary>
    Public Class CashDrawerEntity

        Public Property CashDrawerID As Integer
        Public Property Name As String
        Public Property Workstation As String
        Public Property Active As Boolean?

    End Class

End Namespace
