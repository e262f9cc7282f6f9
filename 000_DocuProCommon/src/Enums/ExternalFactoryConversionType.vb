Namespace DocuProCommon.Enums

    ''' <summary>
    ''' A conversion an export factory applies to the data before it sends it (None sends it as it is).
    ''' </summary>
    Public Enum ExternalFactoryConversionType
        None
    End Enum

End Namespace
