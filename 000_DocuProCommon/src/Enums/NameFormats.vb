Namespace DocuProCommon.Enums

    ''' <summary>
    ''' How a full name string is laid out.
    ''' </summary>
    Public Enum NameFormats
        LastNameFirst
    End Enum

End Namespace
