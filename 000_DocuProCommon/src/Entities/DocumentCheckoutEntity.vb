Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the DocumentCheckout table.
    ''' </summary>
    Public Class DocumentCheckoutEntity

        Public Property CheckoutID As Integer
        Public Property ApplicationId As String
        Public Property Workstation As String
        Public Property DocumentID As Integer?
        Public Property UserID As Integer?
        Public Property ExpiresOn As DateTime?
        Public Property CheckedIn As Boolean?

    End Class

End Namespace
