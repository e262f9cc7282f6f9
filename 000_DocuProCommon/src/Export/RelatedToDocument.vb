Namespace DocuProCommon.Export

    ''' <summary>
    ''' A document an exported document lists as related, with that document's images.
    ''' </summary>
    Public Class RelatedToDocument

        Public Property DocumentId As Integer

        Public Property RelatedDocumentId As Integer

        Public Property Images As New List(Of DocuProCommon.POCO.DocumentImage)

    End Class

End Namespace
