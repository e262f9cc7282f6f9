Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of History in the iDoc master database; HistoryEntityMap maps it.
    ''' </summary>
    Public Class HistoryEntity
        Public Property Id As Integer
        Public Property UserId As Integer?
        Public Property DateTime As DateTime?
        Public Property Type As Integer?
        Public Property ItemId As Integer?
        Public Property CountyId As Integer?
    End Class

End Namespace
