Namespace DocuProCommon.Enums

    ''' <summary>
    ''' How a book type's page number advances per recorded document.
    ''' </summary>
    Public Enum IncrementTypes
        Stamp
    End Enum

End Namespace
