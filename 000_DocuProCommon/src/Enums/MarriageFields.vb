Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Rows of MarriageFields; the value is MarriageFieldID. The seed inserts LicenseNotesExport,
    ''' PartyBirthplaceForeignState and Witness with these ids, after Hispanic Origin (129, inserted
    ''' by release 2017.3 P2); the others are rows the database already holds.
    ''' </summary>
    Public Enum MarriageFields
        PartyBirthplace = 1
        PartyMaidenName = 2
        PartyNameSuffix = 3
        PartyPhoneNumber = 4
        PartyRace = 5
        PartySex = 6
        SubmitterLastSearchedName = 7
        WitnessName = 8
        LicenseNotesExport = 130
        PartyBirthplaceForeignState = 131
        Witness = 132
    End Enum

End Namespace
