''' <summary>
''' A response entry that pairs a package with a sequence number and type text.
''' </summary>
Public Interface IPriaResponse

    Property Package As IPackage
    Property SequenceIdentifier As Int32
    Property Type As String
    Property TypeOtherDescription As String

End Interface
