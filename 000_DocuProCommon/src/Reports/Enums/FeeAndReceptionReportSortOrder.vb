Namespace DocuProCommon.Reports.Enums

    ''' <summary>
    ''' The row order of the fee and reception report.
    ''' </summary>
    Public Enum FeeAndReceptionReportSortOrder
        BookAndPage
        DocNumber
        RecordOrder
    End Enum

End Namespace
