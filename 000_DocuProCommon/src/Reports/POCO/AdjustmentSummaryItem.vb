Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' The total of one adjustment type on the receipt report.
    ''' </summary>
    Public Class AdjustmentSummaryItem

        Public Property AdjustmentType As String

        Public Property Total As Decimal

    End Class

End Namespace
