Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReceiptItems table.
    ''' </summary>
    Public Class ReceiptItemEntity

        Public Property ReceiptItemId As Integer
        Public Property Description As String
        Public Property ReceiptId As Integer?
        Public Property DocumentId As Integer?
        Public Property InstrumentId As Integer?
        Public Property ChargeTotal As Decimal?
        Public Property SortOrder As Integer?
        Public Property DepartmentId As Integer?
        Public Property OverrideCharges As Boolean
        Public Property NoCharges As Boolean

    End Class

End Namespace
