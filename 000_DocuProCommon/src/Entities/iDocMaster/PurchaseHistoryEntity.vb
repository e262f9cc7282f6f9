Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of PurchaseHistory in the iDoc master database; PurchaseHistoryEntityMap maps it.
    ''' </summary>
    Public Class PurchaseHistoryEntity
        Public Property Id As Integer
        Public Property CountyId As Integer?
        Public Property UserId As Integer?
        Public Property PurchaseType As Integer?
        Public Property Product As String
        Public Property SubscriptionId As Integer?
        Public Property DocId As Integer?
        Public Property DocNumber As String
        Public Property Instrument As String
        Public Property PurchasedOn As DateTime?
        Public Property Price As Decimal?
        Public Property CountySharePercent As Decimal?
        Public Property CountyRevenue As Decimal?
        Public Property Fees As Decimal?
        Public Property IsSubscriber As Boolean?
        Public Property ImageId As Integer?
        Public Property Page As Integer?
        Public Property CreatedDate As DateTime?
        Public Property BatchNumber As String
        Public Property CardLast4 As String
        Public Property HistoricalIndex As Boolean
    End Class

End Namespace
