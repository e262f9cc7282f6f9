Imports DocuProNotificationModule

''' <summary>
''' Shared entry point for notifications arriving at the hosted NotifierService; both events are
''' raised with a Nothing sender.
''' </summary>
Public Class NotificationEventManager

#Region "Event Cycle"
    ''' <summary>
    ''' Event handler for receipt of a broadcast from the server
    ''' </summary>
    Public Shared Event BroadcastReceived As EventHandler(Of NotificationEventArgs)

    ''' <summary>
    ''' Event handler for receipt of an ERecording notification from the server
    ''' </summary>
    Public Shared Event ERecordingBroadcast As EventHandler(Of NotificationEventArgs)
#End Region
#Region "Methods"
    ''' <summary>
    ''' A failure in parsing, logging or any event handler falls to the Catch, which calls
    ''' RegisterWithBrateNoServerNotification.
    ''' </summary>
    Public Shared Sub NotificationReceived(ByVal notification As String)
        Try
            Dim _notificationFactory = New BroadcastFactory
            Dim _notificationData = _notificationFactory.ConvertToNotification(notification)
            'Handles the receipt message Log
            NotificationLogManager.LogEvent(_notificationData)
            'Determine which type of event to raise
            Select Case _notificationData.Type
                Case NotifyType.Broadcast
                    ' Start the broadcast event
                    RaiseEvent BroadcastReceived(Nothing, New NotificationEventArgs With {.Notification = _notificationData})
                Case NotifyType.ERecordingStatus
                    RaiseEvent ERecordingBroadcast(Nothing, New NotificationEventArgs With {.Notification = _notificationData})
                ' Other notification types are logged but raise no event.
                Case Else
            End Select
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError("Notification processing failed: " & ex.ToString())
            'Attempts to reconnect the service to the server gracefully
            'This wasn't a replacement to the timers method from the old client
            'but serves more as a backup method
            RegisterWithBrateNoServerNotification()
        End Try
    End Sub

#End Region

End Class
