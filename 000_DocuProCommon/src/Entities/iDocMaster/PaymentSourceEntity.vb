Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of PaymentSources in the iDoc master database; PaymentSourceEntityMap maps it.
    ''' </summary>
    Public Class PaymentSourceEntity
        Public Property Id As Integer
        Public Property AccountId As Integer
        Public Property Type As String
        Public Property MaskedNumber As String
        Public Property Expiration As String
        Public Property Valid As Boolean?
        Public Property [Default] As Boolean?
        Public Property AuthNetPaymentProfileId As Integer?
        Public Property LastVerified As DateTime?
    End Class

End Namespace
