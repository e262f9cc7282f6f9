Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Whether a document is checked out, optionally ignoring the caller's own checkout.
    ''' </summary>
    Public Class DocumentCheckoutCriteria

        Public Property DocumentId As Integer
        Public Property IgnoreSelfCheckout As Boolean
        Public Property ApplicationId As String
        Public Property UserId As Integer
        Public Property MachineName As String

    End Class

End Namespace
