Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Option keys whose values are stored encrypted; the seed matches the member names against
    ''' Options.OptionKey, ignoring case.
    ''' </summary>
    Public Enum EncryptedOptions
        TitlesFTPPassword
    End Enum

End Namespace
