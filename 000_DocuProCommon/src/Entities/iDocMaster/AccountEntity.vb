Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of Accounts in the iDoc master database; AccountEntityMap maps it.
    ''' </summary>
    Public Class AccountEntity
        Public Property Id As Integer
        Public Property Name As String
        Public Property AuthorizeProfileId As Long?
    End Class

End Namespace
