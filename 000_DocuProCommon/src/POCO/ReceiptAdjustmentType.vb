Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A kind of receipt adjustment: whether it affects cash or is negative, its payment type and revenue account.
    ''' </summary>
    Public Class ReceiptAdjustmentType

        Public Property ReceiptAdjustmentTypeID As Integer

        Public Property Name As String

        Public Property Description As String

        Public Property AffectsCash As Boolean?

        Public Property IsNegative As Boolean?

        Public Property PaymentTypeID As Integer?

        Public Property RevenueAccountID As Integer?

    End Class

End Namespace
