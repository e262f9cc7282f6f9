' Carries one INotification to BroadcastReceived and ERecordingBroadcast handlers.
Imports DocuProNotificationModule

Public Class NotificationEventArgs
    Inherits EventArgs
#Region "Properties"
    Public Notification As INotification
#End Region
End Class
