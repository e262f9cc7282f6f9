''' <summary>
''' An embedded document image, held both as an encoded string and as raw bytes. It is tied to a
''' package and document sequence and carries instrument details and recordability and annotation
''' flags.
''' </summary>
Public Interface IEmbeddedDocument

    Property DocumentType As TypeDefinition.EmbeddedDocumentType
    Property EncodedFile As String
    Property Id As Integer
    Property ePackageId As Integer
    Property Image As Byte()
    Property DocumentSequence As Integer
    Property InstrumentCode As String
    Property InstrumentName As String
    Property NonRecordable As Boolean
    Property PackageAnnotationsLoaded As Boolean

End Interface
