''' <summary>
''' The base party contract: an ID, a party type and a location.
''' </summary>
Public Interface IParty
    Property Location As Domain.Location
    Property Id As Integer
    Property Type As TypeDefinition.PartyType

End Interface
