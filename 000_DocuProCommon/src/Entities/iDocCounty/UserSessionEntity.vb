Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of UserSessions in the iDoc county database; UserSessionEntityMap maps it.
    ''' </summary>
    Public Class UserSessionEntity
        Public Property SessionId As Integer
        Public Property UserId As Integer
        Public Property IpAddress As String
        Public Property Started As DateTime?
        Public Property Ended As DateTime?
    End Class

End Namespace
