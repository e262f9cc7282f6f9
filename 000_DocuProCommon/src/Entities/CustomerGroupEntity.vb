Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the CustomerGroups table.
    ''' </summary>
    Public Class CustomerGroupEntity

        Public Property GroupID As Integer
        Public Property CustomerID As Integer

    End Class

End Namespace
