Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of GISAPIRequests in the iDoc master database; GISAPIRequestEntityMap maps it.
    ''' </summary>
    Public Class GISAPIRequestEntity
        Public Property Id As Integer
        Public Property CountyKey As String
        Public Property IpAddress As String
        Public Property EncryptedDocumentId As String
        Public Property DocumentId As String
        Public Property TimeStamp As DateTime
    End Class

End Namespace
