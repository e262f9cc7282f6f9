Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A checkout of an item, as the checkout list shows it.
    ''' </summary>
    Public Class CheckOutItem

        Public Property CheckoutId As Integer

        Public Property ItemId As Integer?

        Public Property ItemType As Integer?

        Public Property UserId As Integer?

        Public Property UserName As String

        Public Property Workstation As String

        Public Property Expiration As Date?

    End Class

End Namespace
