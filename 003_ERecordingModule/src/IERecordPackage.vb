''' <summary>
''' The top-level e-recording package: its type, version identifier, request, and the requesting,
''' receiving and submitting parties.
''' </summary>
Public Interface IERecordPackage

    Property PackageType As TypeDefinition.PackageType
    Property VersionIdentifier As String
    Property Request As IRequest
    Property RecordingParty As IRequestingParty
    Property DocuProParty As IReceivingParty
    Property RecordingVendor As ISubmittingParty
End Interface
