Namespace DocuProCommon.Reports.Criteria

    ''' <summary>
    ''' Filters of the auto-index audit report: the recording window and the instrument groups.
    ''' </summary>
    Public Class AutoIndexAuditReportCriteria

        Public Property InstrumentGroupFilters As New List(Of DocuProCommon.POCO.Lookups.StandardComboBoxItem)

        Public Property StartDate As DateTime

        Public Property EndDate As DateTime

    End Class

End Namespace
