Imports DocuProNotificationModule

''' <summary>
''' A class for inserting dynamic messages into the message space
''' </summary>
Public Class NotificationLogManager

#Region "Declarations"
    ''' <summary>
    ''' The standard message to pass with the object
    ''' </summary>
    Private Shared _message As String = String.Empty

    ''' <summary>
    ''' An array of any parameters that might need to be passed along with the message for a data transfer like
    ''' the IP or Port Numbers, etc
    ''' </summary>
    Private Shared _paramArray() As Object

    ''' <summary>
    ''' The Notification that was passed from the server
    ''' </summary>
    Private Shared _notification As INotification

#End Region

#Region "Methods"
    ''' <summary>
    ''' Logs a new event in the Message feed bound to the form
    ''' </summary>
    Public Shared Sub LogEvent(ByVal customMessage As String, ByVal ParamArray args() As Object)
        ' Kept in shared fields that getMessage reads; they hold their values until the next
        ' custom log call.
        _message = customMessage
        _paramArray = args
        'Add an entry to the message log
        LogEvent(NotificationLogType.Custom)
    End Sub

    Public Shared Sub LogEvent(ByVal notification As INotification)
        ' The notification stays stored and also feeds the Received text of later calls.
        _notification = notification
        LogEvent(NotificationLogType.Received)
    End Sub
    ''' <summary>
    ''' Logs an event in the bound list box at the UI layer
    ''' </summary>
    Public Shared Sub LogEvent(ByVal logType As NotificationLogType)
        'Create a new object of the entry
        Dim newMessage As NotificationLogEntry = New NotificationLogEntry
        ' The text is built at the moment of logging, from whatever shared state is current.
        newMessage.Message = getMessage(logType)
        'Add the message entry to the observer
        LogMessageObserver.AddNewMessage(newMessage)
    End Sub

    ''' <summary>
    ''' Returns an implicit Object holding a String; the fixed cases stamp the current local time.
    ''' </summary>
    Private Shared Function getMessage(ByVal type As NotificationLogType)
        Dim message As Object
        ' A Nothing notification yields placeholder text instead of throwing.
        Dim notifyMessage As String = If(_notification Is Nothing, "Message is not known", _notification.Message)
        Dim notifyType As String = If(_notification Is Nothing, "Unknown", _notification.Type.ToString)
        Select Case type
            Case NotificationLogType.Received, NotificationLogType.Callback
                message = String.Format("BrateNo server sent a message of type {0}, {1} at: {2}", notifyType, notifyMessage, DateTime.Now)
            Case NotificationLogType.Registered
                message = String.Format("Registered with BrateNo server at: {0}", DateTime.Now)
            Case NotificationLogType.Errored
                message = String.Format("An error occurred while attempting to communicate with BrateNo server at: {0}", DateTime.Now)
            Case NotificationLogType.ConnectionClosed
                message = String.Format("BrateNo Server has closed its connection for all clients at: {0}", DateTime.Now)
            Case NotificationLogType.Custom
                Try
                    ' A format error logs the raw template instead of failing the call. For
                    ' example, "Port {1}" with one argument throws FormatException and is logged
                    ' verbatim.
                    message = String.Format(_message, _paramArray)
                Catch ex As Exception
                    message = _message
                End Try
            Case Else
                message = "An unknown type of notification event occurred"
        End Select
        Return message
    End Function

#End Region
End Class
