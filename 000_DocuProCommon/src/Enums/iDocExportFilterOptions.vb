Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Which documents and images an iDoc export takes.
    ''' </summary>
    Public Enum iDocExportFilterOptions
        All
    End Enum

End Namespace
