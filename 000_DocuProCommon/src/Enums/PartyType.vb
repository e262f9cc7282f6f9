Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The side a party of a document stands on (Parties.PartyType).
    ''' </summary>
    Public Enum PartyType
        Grantor = 1
        Grantee = 2
    End Enum

End Namespace
