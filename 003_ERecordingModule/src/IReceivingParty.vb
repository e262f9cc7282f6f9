''' <summary>
''' The recorder's office that receives a package.
''' </summary>
Public Interface IReceivingParty
    Inherits IParty
End Interface
