''' <summary>
''' Holds the book, page and VolCert reference for a document, all kept as strings.
''' </summary>
Public Interface IDocumentInstrument
    Property DocumentId As Integer
    Property Book As String
    Property Page As String
    Property VolCert As String

End Interface
