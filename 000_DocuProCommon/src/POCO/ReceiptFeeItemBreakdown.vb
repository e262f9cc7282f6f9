Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One fee item's amount on a receipt item, for the printed receipt.
    ''' </summary>
    Public Class ReceiptFeeItemBreakdown

        Public Property ReceiptItemId As Integer?

        Public Property FeeItemName As String

        Public Property Amount As Decimal

    End Class

End Namespace
