Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A reason an e-recording package or document can be rejected for.
    ''' </summary>
    Public Class ERejectionReason

        Public Property ERejectionReasonId As Integer

        Public Property Reason As String

        Public Property SortOrder As Integer?

        Public Property Active As Boolean

    End Class

End Namespace
