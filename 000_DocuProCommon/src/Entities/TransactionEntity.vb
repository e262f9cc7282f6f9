Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Transactions table.
    ''' </summary>
    Public Class TransactionEntity

        Public Property TransactionId As Integer
        Public Property PaymentReference As String
        Public Property PaymentType As String
        Public Property TransactionType As String
        Public Property AffectsCash As Boolean?
        Public Property ReceiptId As Integer?
        Public Property ReceiptItemId As Integer?
        Public Property AccountId As Integer?
        Public Property DocumentId As Integer?
        Public Property FeeItemId As Integer?
        ''' <summary>
        ''' RefTransId is a nullable Integer of the same type as TransactionId, so a transaction can
        ''' point to another transaction or to none.
        ''' </summary>
        Public Property RefTransId As Integer?
        Public Property POAReceiptId As Integer?
        Public Property Amount As Decimal?
        Public Property Void As Boolean?
        Public Property ReceiptVoid As Boolean?
        Public Property CreatedDateStamp As DateTime?
        ''' <summary>
        ''' Private is bracketed because it is a Visual Basic keyword; like Void and ReceiptVoid, it
        ''' is a nullable Boolean with three states.
        ''' </summary>
        Public Property [Private] As Boolean?

    End Class

End Namespace
