Namespace DocuProCommon.DocumentAPI.Document

    ''' <summary>
    ''' One document of a Document API document set.
    ''' </summary>
    Public Class documentSetDocument

        Public Property code As String
        Public Property createdate As String
        Public Property datafields As List(Of documentSetDocumentField)
        Public Property documentid As String
        Public Property documenttitle As String
        Public Property documenttype As String
        Public Property mimetype As String
        Public Property modificationdate As String
        Public Property attachments As Object

    End Class

End Namespace
