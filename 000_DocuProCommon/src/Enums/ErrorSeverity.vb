Namespace DocuProCommon.Enums

    ''' <summary>
    ''' How severe a validation issue is.
    ''' </summary>
    Public Enum ErrorSeverity
        Failed
    End Enum

End Namespace
