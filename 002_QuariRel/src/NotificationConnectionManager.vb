#Region "Namespaces"

Imports DocuProNotificationModule
Imports Utilities.Networking
Imports Utilities.Contracts
Imports System.ServiceModel
Imports System.Threading
Imports System.Timers
#End Region

''' <summary>
''' Hosts this client's notifier endpoint on construction, then registers or unregisters that
''' address with the server over short-lived channels.
''' </summary>
Public Class NotificationConnectionManager

#Region "Declarations"
    Private _notificationHost As ServiceHost = Nothing
    ''' <summary>
    ''' Filled by StartHost from the endpoint mapper; keeps its initial value if hosting fails
    ''' before the mapper returns.
    ''' </summary>
    Private _hostAddress As String = String.Empty
    Private _serverAddress As String = String.Empty
    Private _serverName As String = String.Empty
    ''' <summary>
    ''' Set while the reconnection timer runs, so BrateNoServerFaulted can tell a first fault from
    ''' a repeated one.
    ''' </summary>
    Private _serviceIsFaulted As Boolean = False
    'Private reconnection variables
    Private _rconnectionAttemptTimer As New Timers.Timer(10000)
    ''' <summary>
    ''' Raised only in BrateNoServerFaulted and reset to zero by stopReconnectionProcess; StartHost
    ''' stops retrying once it exceeds 3.
    ''' </summary>
    Private _reconnectAttempts As Integer = 0
    ''' <summary>The reconnection timer's handler that the last RegisterClient call attached.</summary>
    Private _reconnectionAttemptHandler As ElapsedEventHandler

#End Region

#Region "Properties"

    ReadOnly Property BrateNoServerAddress As String
        Get
            Return _serverAddress
        End Get
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Actively registers the client with the BrateNo server
    ''' </summary>
    Public Sub RegisterClient(ByVal ipAddress As String, ByVal portNumber As String)
        Try
            RemoveHandler NotificationEventManager.ERecordingBroadcast, AddressOf receiveERecording
            RemoveHandler NotificationEventManager.BroadcastReceived, AddressOf receiveBroadcast
            AddHandler NotificationEventManager.ERecordingBroadcast, AddressOf receiveERecording
            AddHandler NotificationEventManager.BroadcastReceived, AddressOf receiveBroadcast
            ' The reconnection timer retries with the same address and port, every 10 seconds on a
            ' thread-pool thread while the timer is started.
            RemoveHandler _rconnectionAttemptTimer.Elapsed, _reconnectionAttemptHandler
            _reconnectionAttemptHandler = Sub(sender As Object, e As ElapsedEventArgs) RegisterClient(ipAddress, portNumber)
            AddHandler _rconnectionAttemptTimer.Elapsed, _reconnectionAttemptHandler

            ' CInt throws on a non-numeric port, and the general Catch below only logs it.
            _serverAddress = Utilities.Networking.IPNetworking.ResolveTCPServer(ipAddress, CInt(portNumber))
            NotificationLogManager.LogEvent("Attempting to connect to BrateNo Server at IP:{0}", _serverAddress)
            ' A fresh factory per call means no channel stays open between calls; Using disposes
            ' it even when a call throws.
            Using proxyClient As ChannelFactory(Of INotifierServer) = New ChannelFactory(Of INotifierServer)
                proxyClient.Endpoint.Binding = ServiceBindings.TCPBindings
                proxyClient.Endpoint.Address = New EndpointAddress(New Uri(_serverAddress))
                proxyClient.Open()
                Dim server As INotifierServer = proxyClient.CreateChannel
                ' Sends this client's own hosted address so the server knows where to push
                ' notifications.
                server.RegisterClient(_hostAddress)
                proxyClient.Close()
                NotificationLogManager.LogEvent("Successfully registered with to BrateNo server.")
            End Using
        Catch ex As UriFormatException
            ' New Uri throws this when _serverAddress is empty or malformed.
            NotificationLogManager.LogEvent("The Uri locator for the server was invalid, possibly due to the Notification Plugin not currently running.")
        Catch ex As CommunicationObjectFaultedException
            NotificationLogManager.LogEvent("An error occurred while registering with BrateNo server. Error Message: {0}", ex.Message)
        Catch ex As Exception
            'If there is any errors just log it for now
            NotificationLogManager.LogEvent("An error occurred while registering with BrateNo server. Error Message: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Start a new instance of the singleton notification manager
    ''' </summary>
    Public Sub New()
        'Start the process of hosting our notifier service
        ' The host must start before registration, because RegisterClient sends _hostAddress,
        ' which StartHost fills.
        StartHost()
    End Sub

    ''' <summary>
    ''' Actively unregisters the client from the server
    ''' </summary>
    Public Sub Unregister()

        Try
            ' Only the e-recording handler is removed; the broadcast and timer handlers stay
            ' attached.
            RemoveHandler NotificationEventManager.ERecordingBroadcast, AddressOf receiveERecording
            Using proxyClient As ChannelFactory(Of INotifierServer) = New ChannelFactory(Of INotifierServer)
                proxyClient.Endpoint.Binding = ServiceBindings.TCPBindings
                ' Uses the address from the last RegisterClient call; without one, New Uri throws
                ' and the error is only logged.
                proxyClient.Endpoint.Address = New EndpointAddress(New Uri(_serverAddress))
                proxyClient.Open()
                Dim server As INotifierServer = proxyClient.CreateChannel
                server.UnregisterClient(_hostAddress)
                proxyClient.Close()
                NotificationLogManager.LogEvent("Successfully unregistered with to BrateNo server.")
            End Using
        Catch ex As Exception
            'If there is any errors just log it for now
            NotificationLogManager.LogEvent("Errors Occurred while trying to unregister the client")
        End Try
    End Sub

    ''' <summary>
    ''' Processes a new notification to use with the server
    ''' </summary>
    Public Sub Notify(ByVal notification As INotification)
        'Since we will have tons of clients running in our agency we don't want our main server app
        'to hang on to a queue of notifications (think of DDOS attacks in those cases)
        'We will just pass the broadcast to the connector and let it deal with any connection related
        'Problems in case our server is down than we will see that there are some active clients running
        'with no one connected to our main notification server
        NotificationConnector.Notify(notification, _serverAddress)
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Starts the host server and listens for events
    ''' </summary>
    Private Sub StartHost()

        ' Failures are logged; after more than 3 attempts the reconnection timer is stopped and
        ' the attempt count cleared.
        Try
            'Resolve the current address of this service into an IP address so we can try to use it
            Dim _address As ServerEnpointMapper = New Utilities.Networking.ServerEnpointMapper(New ClientServiceValues)
            ' Must be set before the ServiceHost is built, as it is both the base address and the
            ' endpoint address.
            _hostAddress = _address.TCPAddress
            NotificationLogManager.LogEvent("Attempting to start the Client Notification Service @IP : {0}", _hostAddress)
            'Add a host service for the notifier
            _notificationHost = New ServiceHost(GetType(NotifierService), New Uri(_hostAddress))
            Dim _netTcpbinding As NetTcpBinding = ServiceBindings.TCPBindings(BindingValueType.NetTcp)
            _notificationHost.AddServiceEndpoint(GetType(INotifierService), _netTcpbinding, _hostAddress)
            ' Once open, incoming Notify calls reach NotifierService, which passes them to
            ' NotificationEventManager.
            _notificationHost.Open()
            NotificationLogManager.LogEvent("Successfully started the Client Notification Service on IP : {0}", _hostAddress)
        Catch ex As Exception
            'If there is any errors than just log it for now
            NotificationLogManager.LogEvent("Unable to start the Client Notification Service on IP : {0}. Error: {1}", _hostAddress, ex.Message)
            If _reconnectAttempts > 3 Then
                NotificationLogManager.LogEvent("Attempts to host the Notify service have been stopped, use the manual start process. Error: {0}", ex.Message)
                stopReconnectionProcess()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' handles the event when a new broadcast is received from the server
    ''' </summary>
    Private Sub receiveBroadcast(ByVal sender As Object, ByVal e As NotificationEventArgs)
    End Sub

    ''' <summary>
    ''' Forwards e-recording notifications to the application-wide notifier as a package status
    ''' event.
    ''' </summary>
    Private Sub receiveERecording(ByVal sender As Object, ByVal e As NotificationEventArgs)
        modMain.BrateNoNotifier.OnPackageStatusNotification(New DocuProEventArgs(Of INotification)(e.Notification))
    End Sub
#End Region

#Region "Connection Events"
    ''' <summary>
    ''' Attempts to reconnect to the Notification Server after a fault occurs
    ''' </summary>
    Private Sub BrateNoServerFaulted(ByVal sender As Object, ByVal e As EventArgs)
        ' A repeated fault counts a reconnection attempt, while a first fault logs a generic
        ' error; either way the timer is started.
        If _serviceIsFaulted = True Then
            NotificationLogManager.LogEvent("Attempting to reconnect to BrateNo server @{0}...", DateTime.Now.ToString("hh:mm:ss"))
            _reconnectAttempts += 1
        Else
            NotificationLogManager.LogEvent(NotificationLogType.Errored)
        End If
        startReconnectionProcess()
    End Sub

#Region "Reconnection Methods"
    Private Sub startReconnectionProcess()
        _serviceIsFaulted = True
        'Start the faulted server reconnection timer
        _rconnectionAttemptTimer.Start()
    End Sub

    ''' <summary>
    ''' Clears both the flag and the count, so the next fault is treated as a first fault again.
    ''' </summary>
    Private Sub stopReconnectionProcess()
        'Stops the faulted reconnection timer
        _rconnectionAttemptTimer.Stop()
        'Set the server state back to normal
        _serviceIsFaulted = False
        _reconnectAttempts = 0
    End Sub
#End Region
#End Region

End Class
