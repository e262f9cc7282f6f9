Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the historical index listings.
    ''' </summary>
    Public Class HistoricalIndexCriteria

        Public Property HistoricalIndexID As Integer?

        Public Property IncludeRestricted As Boolean

        Public Property OnlyTopLevelItems As Boolean

        Public Property ParentIdFilter As Integer?

    End Class

End Namespace
