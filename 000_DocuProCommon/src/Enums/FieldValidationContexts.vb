Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The step a marriage licence's fields are checked for: processing or recording.
    ''' </summary>
    Public Enum FieldValidationContexts
        Process
        Record
    End Enum

End Namespace
