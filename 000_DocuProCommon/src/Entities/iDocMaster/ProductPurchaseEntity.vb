Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of ProductPurchases in the iDoc master database; ProductPurchaseEntityMap maps it.
    ''' </summary>
    Public Class ProductPurchaseEntity
        Public Property Id As Integer
        Public Property SubscriptionId As Integer
        Public Property SubscriptionProductId As Integer?
        Public Property PurchasingUserId As Integer
        Public Property PurchasedOn As DateTime
        Public Property PaidOn As DateTime?
        Public Property Price As Decimal?
        Public Property ItemId As Integer?
        Public Property ItemType As Integer?
        Public Property ReversalDate As DateTime?
        Public Property BatchNumber As String
        Public Property CardLast4 As String
        Public Property HistoricalIndex As Boolean
    End Class

End Namespace
