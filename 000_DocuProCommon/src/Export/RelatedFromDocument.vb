Namespace DocuProCommon.Export

    ''' <summary>
    ''' A document that lists an exported document as related, with its images.
    ''' </summary>
    Public Class RelatedFromDocument

        Public Property DocumentId As Integer

        Public Property RelatedDocumentId As Integer

        Public Property Images As New List(Of DocuProCommon.POCO.DocumentImage)

    End Class

End Namespace
