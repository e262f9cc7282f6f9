Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of BlockedRequests in the iDoc master database; BlockedRequestEntityMap maps it.
    ''' </summary>
    Public Class BlockedRequestEntity
        Public Property Id As Integer
        Public Property UserId As Integer
        Public Property CountyId As Integer
        Public Property DocId As Integer
        Public Property FileName As String
        Public Property UserName As String
        Public Property DateStamp As DateTime
    End Class

End Namespace
