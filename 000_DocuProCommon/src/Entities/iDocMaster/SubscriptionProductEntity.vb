Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of SubscriptionProducts in the iDoc master database; SubscriptionProductEntityMap maps it.
    ''' </summary>
    Public Class SubscriptionProductEntity
        Public Property Id As Integer
    End Class

End Namespace
