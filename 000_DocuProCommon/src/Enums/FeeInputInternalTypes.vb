Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The fee-calculation inputs whose length the database limits.
    ''' </summary>
    Public Enum FeeInputInternalTypes
        AssessorNumber
        Book
        RecordingNumber
        Grantor
        Grantee
        Page
        TorrensNumber
    End Enum

End Namespace
