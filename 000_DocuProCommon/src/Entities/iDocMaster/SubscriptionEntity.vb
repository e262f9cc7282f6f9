Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of Subscriptions in the iDoc master database; SubscriptionEntityMap maps it.
    ''' </summary>
    Public Class SubscriptionEntity
        Public Property Id As Integer
        Public Property AccountId As Integer
        Public Property CountyId As Integer
        Public Property SubscriptionDefinitionId As Integer?
        Public Property PurchasedOn As DateTime?
        Public Property StartsOn As DateTime?
        Public Property ExpiresOn As DateTime?
        Public Property PaidOn As DateTime?
        Public Property Price As Decimal?
        Public Property AutoRenew As Boolean
        Public Property RemainingViews As Integer
        Public Property RemainingPrints As Integer
        Public Property AllowPreview As Boolean?
        Public Property RenewalReminderSent As Boolean?
        Public Property RenewalComplete As Boolean?
        Public Property ReversalDate As DateTime?
        Public Property AllowPrintFromPreview As Boolean?
        Public Property BatchNumber As String
        Public Property CardLast4 As String
    End Class

End Namespace
