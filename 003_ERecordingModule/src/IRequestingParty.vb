''' <summary>
''' An IParty with a contact name, contact type and value, and read-only display text.
''' </summary>
Public Interface IRequestingParty

    Inherits IParty


    Property ContactName As String
    Property ContactType As String
    Property ContactValue As String
    ReadOnly Property ContactDisplay As String


End Interface
