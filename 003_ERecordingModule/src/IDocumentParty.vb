''' <summary>
''' Extends IParty with first, middle and last names, a format string and a read-only full name.
''' </summary>
Public Interface IDocumentParty
    Inherits IParty

    Property FirstName As String

    Property LastName As String

    Property MiddleName As String

    Property FullNameFormat As String

    ReadOnly Property FullName As String

End Interface
