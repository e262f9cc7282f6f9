''' <summary>
''' Provides a means of logging system messages in real-time to the user as well as to the application
''' </summary>
Public Class LogMessageObserver
    ''' <summary>
    ''' Defines a new log entry event which is raised at the instant a new message is added to the log
    ''' </summary>
    ''' <param name="logMessageObserver">The observer that raised the event</param>
    ''' <param name="eventArgs">The additional event args</param>
    Public Shared Event NewLogEntry(ByVal logMessageObserver As LogMessageObserver, ByVal eventArgs As DocuProEventArgs(Of NotificationLogEntry))

    ''' <summary>
    ''' Sends a new message to the log manager
    ''' </summary>
    ''' <param name="logentry">The message entry to add to the log</param>
    Public Shared Sub AddNewMessage(ByVal logentry As NotificationLogEntry)
        'Blindly raise the notification event
        RaiseEvent NewLogEntry(New LogMessageObserver, New DocuProEventArgs(Of NotificationLogEntry)(logentry))
    End Sub
End Class
