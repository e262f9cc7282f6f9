Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Checkouts table.
    ''' </summary>
    Public Class CheckoutEntity

        Public Property CheckoutID As Integer
        Public Property Workstation As String
        Public Property ApplicationId As String
        Public Property ItemID As Integer?
        Public Property ItemType As Integer?
        Public Property UserId As Integer?
        Public Property Expiration As DateTime?
        Public Property CheckedOut As Boolean?

    End Class

End Namespace
