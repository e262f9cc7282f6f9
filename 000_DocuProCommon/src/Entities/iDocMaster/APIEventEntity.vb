Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of APIEvents in the iDoc master database; ApiEventEntityMap maps it.
    ''' </summary>
    Public Class APIEventEntity
        Public Property Id As Integer
        Public Property EventTime As DateTime
        Public Property AccessKey As String
        Public Property IpAddress As String
        Public Property QueryString As String
        Public Property UpdateTime As DateTime?
        Public Property ApiUserId As Integer?
        Public Property CountyKey As String
    End Class

End Namespace
