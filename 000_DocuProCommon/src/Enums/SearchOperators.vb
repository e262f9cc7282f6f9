Namespace DocuProCommon.Enums

    ''' <summary>
    ''' How a search filter value is compared.
    ''' </summary>
    Public Enum SearchOperators
        [Equals]
    End Enum

End Namespace
