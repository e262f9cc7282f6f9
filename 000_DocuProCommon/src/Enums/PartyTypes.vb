Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Parties.PartyType: 1 grantor, 2 grantee. Grantor and Grantee are the other spellings of the same values; in this
    ''' order of declaration ToString gives "Grantor" and "Grantee" (the name the runtime's search over the values hits).
    ''' </summary>
    Public Enum PartyTypes
        TYPE_GRANTOR = 1
        Grantor = 1
        Grantee = 2
        TYPE_GRANTEE = 2
    End Enum

End Namespace
