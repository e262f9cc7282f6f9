''' <summary>
''' Describes an item with a title, active flag, sort key, embedded-document type and a nullable
''' validation flag.
''' </summary>
Public Interface IActionItem
    Property Id As Integer
    Property Title As String
    Property IsActive As Boolean
    Property Sort As Integer
    Property IsValidated As Nullable(Of Boolean)

    Property Type As TypeDefinition.EmbeddedDocumentType


End Interface
