Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Transactions.TransactionType, stored as the member's name.
    ''' </summary>
    Public Enum TransactionTypes
        Payment
        DebtorBal
    End Enum

End Namespace
