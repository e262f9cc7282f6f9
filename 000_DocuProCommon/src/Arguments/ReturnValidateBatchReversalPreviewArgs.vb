Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' Which documents of a return/validate batch to preview for reversal.
    ''' </summary>
    Public Class ReturnValidateBatchReversalPreviewArgs

        Public Property BatchId As Integer

        Public Property ReverseReturns As Boolean

        Public Property ReverseValidations As Boolean

        Public Property ReturnAll As Boolean

    End Class

End Namespace
