Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The side a party of a document stands on, as the exports name it (Parties.PartyType).
    ''' </summary>
    Public Enum PartyTypes
        Grantor = 1
        Grantee = 2
    End Enum

End Namespace
