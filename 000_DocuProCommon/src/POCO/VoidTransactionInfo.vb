Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A receipt's transaction as voiding a receipt reads it (PaymnetType is spelt as its callers spell it).
    ''' </summary>
    Public Class VoidTransactionInfo

        Public Property TransactionId As Integer

        Public Property TransactionType As String

        Public Property PaymnetType As String

        Public Property Amount As Decimal

    End Class

End Namespace
