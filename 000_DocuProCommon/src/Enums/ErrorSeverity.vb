Namespace DocuProCommon.Enums

    ''' <summary>
    ''' How severe a validation issue is.
    ''' </summary>
    Public Enum ErrorSeverity
        Failed

        Critical
        Warning
    End Enum

End Namespace
