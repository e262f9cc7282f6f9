Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An adjustment receipt with the type, amount, payment type and reference of its transaction.
    ''' </summary>
    Public Class AdjustmentReceipt

        Public Property ReceiptId As Integer

        Public Property ReceiptNumber As String

        Public Property ReceiptDate As Date?

        Public Property ReceiptMemo As String

        Public Property CashDrawerId As Integer?

        Public Property UserId As Integer?

        Public Property AdjustmentTypeId As Integer?

        Public Property Amount As Decimal

        Public Property IsVoided As Boolean

        Public Property PaymentTypeId As Integer?

        Public Property ReferenceNumber As String

    End Class

End Namespace
