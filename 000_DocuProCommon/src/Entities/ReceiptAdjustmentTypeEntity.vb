Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ReceiptAdjustmentTypes table.
    ''' </summary>
    Public Class ReceiptAdjustmentTypeEntity

        Public Property ReceiptAdjustmentTypeID As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property AffectsCash As Boolean
        Public Property IsNegative As Boolean
        Public Property PaymentTypeID As Integer?
        Public Property RevenueAccountID As Integer?

    End Class

End Namespace
