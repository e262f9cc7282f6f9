''' <summary>
''' Hosted by NotificationConnectionManager.StartHost; WCF creates its instances, so shared state
''' lives in NotificationEventManager.
''' </summary>
Public Class NotifierService
    Implements BrateNoNotificationModule.INotifierService

    Public Sub Notify(ByVal notification As String) Implements BrateNoNotificationModule.INotifierService.Notify
        'Handles all of the notifications that are received from the server
        NotificationEventManager.NotificationReceived(notification)
    End Sub

End Class
