Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A cash drawer receipts are taken into, and the workstation it belongs to.
    ''' </summary>
    Public Class CashDrawer

        Public Property CashDrawerId As Integer

        Public Property Name As String

        Public Property Workstation As String

        Public Property IsActive As Boolean

    End Class

End Namespace
