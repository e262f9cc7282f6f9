''' <summary>
''' Describes a party by its name, a contact name and a location.
''' </summary>
Public Interface IContactParty
    Property ContactName As String
    Property Location As Domain.Location
    Property Name As String
End Interface
