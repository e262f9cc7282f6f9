''' <summary>
''' A notification sent through the notification server.
''' </summary>
Public Interface INotification
    Property Message As String
    Property Type As NotifyType
End Interface

''' <summary>
''' A notification as read from its wire text by <see cref="BroadcastFactory"/>.
''' </summary>
Public Class Notification
    Implements INotification

    Public Property Message As String Implements INotification.Message
    Public Property Type As NotifyType Implements INotification.Type
End Class
