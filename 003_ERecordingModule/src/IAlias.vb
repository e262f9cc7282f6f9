''' <summary>
''' Holds an alias name both split into first, middle, last and suffix parts and as unparsed text,
''' plus a sequence number, alias type and extra description.
''' </summary>
Public Interface IAlias
    Property Id As Integer
    Property FirstName As String
    Property MiddleName As String
    Property LastName As String
    Property NameSuffix As String
    Property UnparsedName As String
    Property SequenceId As Integer
    Property AliasType As ERecordingModule.TypeDefinition.AliasType
    Property OtherDescription As String

End Interface
