Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' A revenue account's total on the adjustments-only report.
    ''' </summary>
    Public Class RevenueAccountAdjustmentReportItem

        Public Property AccountId As Integer?

        Public Property AccountName As String

        Public Property AccountNumber As String

        Public Property Amount As Decimal?

    End Class

End Namespace
