Imports DocuProNotificationModule

''' <summary>
''' Duplex-callback client that registers a name with a communicator service and raises instance
''' events for notifications pushed back through IClientCallback.
''' </summary>
Public Class NotificationClient
    Implements IClientCallback, IDisposable

#Region "Declarations"
    Private ReadOnly _clientName As String = String.Empty
    Private ReadOnly _serviceAddress As String = String.Empty

    Private proxyClient As CommunicatorClientProxy

#End Region

#Region "Event Cycle"
    ''' <summary>
    ''' Event handler for receipt of a broadcast from the server
    ''' </summary>
    Public Event BroadcastReceived As EventHandler(Of NotificationEventArgs)

    ''' <summary>
    ''' Event handler for receipt of an ERecording notification from the server
    ''' </summary>
    Public Event ERecordingBroadcast As EventHandler(Of NotificationEventArgs)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Both arguments are required; Nothing or an empty string raises ArgumentNullException.
    ''' </summary>
    Public Sub New(ByVal serviceAddress As String, ByVal clientName As String)
        If String.IsNullOrEmpty(serviceAddress) Then
            Throw New ArgumentNullException("The Notification service address is required to create a new Notification client.")
        End If
        If String.IsNullOrEmpty(clientName) Then
            Throw New ArgumentNullException("The Notification client name is required to create a new Notification client.")
        End If
        _serviceAddress = serviceAddress
        _clientName = clientName
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Calls the Server to notify the specific client provided in the clientName parameter
    ''' </summary>
    ''' <remarks>Forces all connected clients to receive a notification from the server</remarks>
    Public Sub Notify(ByVal notification As String)
        Throw New NotImplementedException("Notifying the Notification Server is not yet functional.")
    End Sub

    ''' <summary>
    ''' Registers the client name with the notification service
    ''' </summary>
    Public Sub Register()
        Try
            'Create a proxy client
            proxyClient = New CommunicatorClientProxy(Me, New System.ServiceModel.EndpointAddress(New System.Uri(_serviceAddress)))
            proxyClient.Register(_clientName)
        Catch ex As Exception
            ' Throw rethrows with the original stack trace, so callers see the real registration
            ' failure.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Unregisters the client from the notification server
    ''' </summary>
    Public Sub UnRegister()
        Try
            ' A new proxy is built here, so UnRegister does not depend on an earlier Register
            ' call.
            proxyClient = New CommunicatorClientProxy(Me, New System.ServiceModel.EndpointAddress(New System.Uri(_serviceAddress)))
            proxyClient.Unregister(_clientName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Inbound notification from the server
    ''' </summary>
    Public Sub NotificationReceived(ByVal notification As String) Implements DocuProNotificationModule.IClientCallback.NotificationReceived
        Try
            Dim _notificationFactory = New BroadcastFactory
            Dim _notificationData = _notificationFactory.ConvertToNotification(notification)
            'Handles the receipt message Log
            NotificationLogManager.LogEvent(_notificationData)
            'Determine which type of event to raise
            Select Case _notificationData.Type
                Case NotifyType.Broadcast
                    ' Start the broadcast event
                    RaiseEvent BroadcastReceived(Me, New NotificationEventArgs With {.Notification = _notificationData})
                Case NotifyType.ERecordingStatus
                    RaiseEvent ERecordingBroadcast(Me, New NotificationEventArgs With {.Notification = _notificationData})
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

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the proxy from the most recent Register or UnRegister call is closed.
                If proxyClient IsNot Nothing Then
                    proxyClient.Close()
                End If
            End If
        End If
        ' Once set, later Dispose calls skip the cleanup.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
