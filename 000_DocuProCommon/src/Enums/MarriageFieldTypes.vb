Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Rows of MarriageFieldTypes; the value is MarriageFieldTypeID. Multiple choice is 5, the type
    ''' release 2017.3 P2 gives the Hispanic Origin selections.
    ''' </summary>
    Public Enum MarriageFieldTypes
        dropdown = 1
        notes = 2
        witness = 3
        multiplechoice = 5
    End Enum

End Namespace
