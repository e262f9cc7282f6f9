Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Rows of MarriageStates; the value is MarriageStateID. Wyoming is 5, the state release 2017.3
    ''' P2 adds the Hispanic Origin field for.
    ''' </summary>
    Public Enum MarriageStates
        Utah = 1
        Arizona = 2
        Oklahoma = 3
        Indiana = 4
        Wyoming = 5
        Nebraska = 6
        Virginia = 7
        MO = 8
    End Enum

End Namespace
