Namespace DocuProCommon.Enums

    ''' <summary>
    ''' What a validation issue was found in.
    ''' </summary>
    Public Enum ValidationTypes
        Saving
    End Enum

End Namespace
