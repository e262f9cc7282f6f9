Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of UserTermsAgreements in the iDoc master database; UserTermsAgreementEntityMap maps it.
    ''' </summary>
    Public Class UserTermsAgreementEntity
        Public Property Id As Integer
    End Class

End Namespace
