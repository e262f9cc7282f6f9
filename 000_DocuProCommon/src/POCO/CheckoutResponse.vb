Namespace DocuProCommon.POCO

    ''' <summary>
    ''' Whether an item is checked out to someone else, and to whom.
    ''' </summary>
    Public Class CheckoutResponse

        Public Property IsCheckedOut As Boolean

        Public Property UserName As String

        Public Property Workstation As String

    End Class

End Namespace
