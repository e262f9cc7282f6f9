''' <summary>
''' Hosted by NotificationConnectionManager.StartHost; WCF creates its instances, so shared state
''' lives in NotificationEventManager.
''' </summary>
Public Class NotifierService
    Implements DocuProNotificationModule.INotifierService

    Public Sub Notify(ByVal notification As String) Implements DocuProNotificationModule.INotifierService.Notify
        'Handles all of the notifications that are received from the server
        NotificationEventManager.NotificationReceived(notification)
    End Sub

End Class
