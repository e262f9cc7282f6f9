Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of PasswordChangeLog in the iDoc master database; PasswordChangeLogEntityMap maps it.
    ''' </summary>
    Public Class PasswordChangeLogEntity
        Public Property Id As Long
        Public Property UserId As Integer
        Public Property Timestamp As DateTime
        Public Property NewPassword As String
    End Class

End Namespace
