Namespace DocuProCommon.Reports.POCO

    ''' <summary>
    ''' A transaction amount with its revenue account and receipt, for account summaries.
    ''' </summary>
    Public Class AccountTransactionSummaryItem

        Public Property AccountID As Integer?

        Public Property AccountName As String

        Public Property AccountNumber As String

        Public Property SortOrder As Integer

        Public Property ReceiptID As Integer

        Public Property ReceiptType As String

        Public Property Amount As Decimal?

    End Class

End Namespace
