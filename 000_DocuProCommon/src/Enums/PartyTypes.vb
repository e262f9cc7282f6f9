Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Parties.PartyType: 1 grantor, 2 grantee.
    ''' </summary>
    Public Enum PartyTypes
        TYPE_GRANTOR = 1
        TYPE_GRANTEE = 2
        Grantor = 1
        Grantee = 2
    End Enum

End Namespace
