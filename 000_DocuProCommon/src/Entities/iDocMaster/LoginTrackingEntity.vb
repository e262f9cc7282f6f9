Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of LoginTracking in the iDoc master database; LoginTrackingEntityMap maps it.
    ''' </summary>
    Public Class LoginTrackingEntity
        Public Property Id As Long
        Public Property UserId As Integer?
        Public Property Username As String
        Public Property IpAddress As String
        Public Property CausedLock As Boolean
        Public Property ValidCredentials As Boolean
        Public Property WasLoggedIn As Boolean
        Public Property Timestamp As DateTime
        Public Property UnlockedByAdmin As Boolean
        Public Property UnlockTimestamp As DateTime?
        Public Property PasswordChangeLogId As Long?
        Public Property FailedDueToLock As Boolean
        Public Property UnlockedByUserName As String
    End Class

End Namespace
