Namespace DocuProCommon.Enums

    ''' <summary>
    ''' How the annotation extract writes each annotation's line.
    ''' </summary>
    Public Enum AnnotationExtractOutputFormats
        ''' <summary>The columns of the report's header, separated by "|".</summary>
        PipeDelimited = 0
    End Enum

End Namespace
