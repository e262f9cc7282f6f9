Namespace DocuProCommon.DocumentAPI.Document

    ''' <summary>
    ''' The attachments of a Document API document.
    ''' </summary>
    Public Class documentSetDocumentAttachments

        Public Property multiimage As documentSetDocumentAttachmentsMultiimage

    End Class

End Namespace
