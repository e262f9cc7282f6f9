Namespace DocuProCommon.DocumentAPI.Document

    ''' <summary>
    ''' One page of a Document API image attachment: its MIME type and its data in Base64.
    ''' </summary>
    Public Class documentSetDocumentAttachmentsMultiimageImage

        Public Property mimetype As String
        Public Property Value As String

    End Class

End Namespace
