Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the iDocSyncNotifications table of the products database.
    ''' </summary>
    Public Class IDocSyncNotificationEntity

        Public Property Id As Long
        Public Property CustomerId As Integer
        Public Property Type As String
        Public Property RecordCount As Integer
        Public Property Message As String
        Public Property StartDateTime As DateTime
        Public Property EndDateTime As DateTime?
        Public Property Success As Boolean
        Public Property RanFromScheduler As Boolean?

    End Class

End Namespace
