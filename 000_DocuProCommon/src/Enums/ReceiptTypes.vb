Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Receipts.Type, stored as the member's name (e.g. "Adjustment").
    ''' </summary>
    Public Enum ReceiptTypes
        Adjustment
    End Enum

End Namespace
