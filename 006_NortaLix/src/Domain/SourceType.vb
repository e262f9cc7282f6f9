' Numbers five source kinds from 1 through 5, so zero names none.
Namespace Domain
    Public Enum SourceType
        Plugin = 1
        Service = 2
        AlternateService = 3
        LegacyService = 4
        LegacyAlternateService = 5
    End Enum
End Namespace
