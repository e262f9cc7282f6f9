Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of PasswordResetKeys in the iDoc master database; PasswordResetKeyEntityMap maps it.
    ''' </summary>
    Public Class PasswordResetKeyEntity
        Public Property Id As Integer
        Public Property UserId As Integer?
        Public Property ResetKey As String
        Public Property Expires As DateTime?
    End Class

End Namespace
