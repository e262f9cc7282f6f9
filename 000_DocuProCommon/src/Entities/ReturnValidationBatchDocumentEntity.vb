Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReturnValidationBatchDocuments table.
    ''' </summary>
    Public Class ReturnValidationBatchDocumentEntity

        ''' <summary>
        ''' BatchId is a non-nullable Integer, so an instance built without setting it holds 0, not
        ''' Nothing.
        ''' </summary>
        Public Property BatchId As Integer
        Public Property DocumentId As Integer
        Public Property Type As String
        ''' <summary>
        ''' Both Original dates are nullable, so Nothing here means no date is held, unlike BatchId
        ''' and DocumentId, which default to 0.
        ''' </summary>
        Public Property OriginalValidationDate As DateTime?
        Public Property OriginalReturnDate As DateTime?

    End Class

End Namespace
