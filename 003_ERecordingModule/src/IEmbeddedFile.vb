''' <summary>
''' A file embedded in a document: its type, encoding, name and description, its list of document
''' images, a helper-image flag, and read-only PrimaryImage and SecondaryImages accessors.
''' </summary>
Public Interface IEmbeddedFile
    ReadOnly Property PrimaryImage As IEmbeddedDocument
    ReadOnly Property SecondaryImages As IEnumerable(Of IEmbeddedDocument)

    Property FileType As String

    Property Id As String

    Property FileName As String

    Property EncodingType As String

    Property Description As String

    Property DocumentSequence As Integer

    Property DocumentImages As List(Of IEmbeddedDocument)

    Property HasHelperImages As Boolean
End Interface
