''' <summary>
''' The vendor that submits a package; Id is the eVendorID and Code the vendor code.
''' </summary>
Public Interface ISubmittingParty
    Inherits IParty

    Property Code As String
End Interface
