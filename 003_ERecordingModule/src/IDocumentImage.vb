''' <summary>
''' Locates one page image of a document by relative path, file name and page number.
''' </summary>
Public Interface IDocumentImage
    Property DocumentId As Integer
    Property RelativePath As String
    Property FileName As String
    Property PageNumber As Integer
End Interface
