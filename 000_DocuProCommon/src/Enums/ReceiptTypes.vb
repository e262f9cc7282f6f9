Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Receipts.Type, stored as the member's name.
    ''' </summary>
    Public Enum ReceiptTypes
        Currency
    End Enum

End Namespace
