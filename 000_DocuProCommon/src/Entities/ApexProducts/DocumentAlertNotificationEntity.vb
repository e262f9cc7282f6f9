Namespace DocuProCommon.Entities.ApexProducts

    ''' <summary>
    ''' A row of DocumentAlertEmailHistory in the products and customers database; DocumentAlertNotificationEntityMap maps it.
    ''' </summary>
    Public Class DocumentAlertNotificationEntity
        Public Property DocumentAlertEmailHistoryID As Integer
        Public Property CustomerKey As String
        Public Property NumberOfEmailsSent As Integer
        Public Property StartTime As DateTime
        Public Property EndTime As DateTime?
        Public Property Success As Boolean
        Public Property Message As String
    End Class

End Namespace
