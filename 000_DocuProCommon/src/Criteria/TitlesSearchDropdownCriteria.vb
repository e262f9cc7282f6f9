Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Options of the title search drop-down lists.
    ''' </summary>
    Public Class TitlesSearchDropdownCriteria

        Public Property IncludeRecordsInTitlesTable As Boolean

    End Class

End Namespace
