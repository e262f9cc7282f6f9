Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of DocumentAlertHistory in the iDoc master database; DocumentAlertHistoryEntityMap maps it.
    ''' </summary>
    Public Class DocumentAlertHistoryEntity
        Public Property DocumentAlertHistoryId As Integer
        Public Property UserId As Integer
        Public Property CountyId As Integer
        Public Property TriggerCondition As String
        Public Property AlertDate As DateTime
        Public Property DocNumber As String
        Public Property Department As String
        Public Property Email As String
    End Class

End Namespace
