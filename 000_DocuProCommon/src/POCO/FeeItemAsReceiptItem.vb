Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A fee shown as a line of its own on a receipt.
    ''' </summary>
    Public Class FeeItemAsReceiptItem

        Public Property ReceiptItemId As Integer?

        Public Property ItemName As String

        Public Property Fees As Decimal

    End Class

End Namespace
