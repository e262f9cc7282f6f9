Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Transactions.PaymentType, stored as the member's name.
    ''' </summary>
    Public Enum PaymentTypes
        Deposit
        Unspecified
    End Enum

End Namespace
