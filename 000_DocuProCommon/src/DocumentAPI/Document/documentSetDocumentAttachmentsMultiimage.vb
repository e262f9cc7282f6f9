Namespace DocuProCommon.DocumentAPI.Document

    ''' <summary>
    ''' The multi-page image attachment of a Document API document: its pages and their header.
    ''' </summary>
    Public Class documentSetDocumentAttachmentsMultiimage

        Public Property image As List(Of documentSetDocumentAttachmentsMultiimageImage)
        Public Property code As String
        Public Property createdate As String
        Public Property documentid As String
        Public Property mimetype As String
        Public Property modificationdate As String
        Public Property title As String

    End Class

End Namespace
