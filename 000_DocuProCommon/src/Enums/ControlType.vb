Namespace DocuProCommon.Enums.Control

    ''' <summary>
    ''' Values of the license_control_type option, which selects how marriage licenses are
    ''' handled. Release 2018.1.3 turns on "export only recorded licenses" for SingleType.
    ''' </summary>
    Public Enum ControlType
        SingleType = 1
    End Enum

End Namespace
