' Stand-in for the notification server, a separate program not in the repo: it keeps the clients that
' register and pushes each notification to them, to the INotifierService hosts registered by address and
' to the duplex clients registered by name.
Imports System.ServiceModel
Imports DocuProNotificationModule

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class NotifierServer
    Implements INotifierServer, ICommunicatorService

    Private ReadOnly _clients As New List(Of String)
    Private ReadOnly _callbacks As New Dictionary(Of String, IClientCallback)
    Private ReadOnly _pushLock As New Object

    ''' <summary>
    ''' The addresses registered through <see cref="INotifierServer"/>.
    ''' </summary>
    Public ReadOnly Property Clients As List(Of String)
        Get
            SyncLock _clients
                Return _clients.ToList()
            End SyncLock
        End Get
    End Property

    Public Sub RegisterClient(ByVal address As String) Implements INotifierServer.RegisterClient
        SyncLock _clients
            If Not _clients.Contains(address) Then _clients.Add(address)
        End SyncLock
    End Sub

    Public Sub UnregisterClient(ByVal address As String) Implements INotifierServer.UnregisterClient
        SyncLock _clients
            _clients.Remove(address)
        End SyncLock
    End Sub

    Public Sub RegisterName(ByVal value As String) Implements ICommunicatorService.RegisterClient
        SyncLock _callbacks
            _callbacks(value) = OperationContext.Current.GetCallbackChannel(Of IClientCallback)()
        End SyncLock
    End Sub

    Public Sub UnregisterName(ByVal value As String) Implements ICommunicatorService.UnregisterClient
        SyncLock _callbacks
            _callbacks.Remove(value)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Pushes the notification to every registered client; one that can't be reached is skipped.
    ''' One notification at a time: under Mono a client's net.tcp host can miss a second connection that
    ''' comes while it accepts one.
    ''' </summary>
    Public Sub Notify(ByVal notification As String) Implements INotifierServer.Notify
        SyncLock _pushLock
            For Each address In Clients
                Dim factory As New ChannelFactory(Of INotifierService)(ServiceBindings.TCPBindings, New EndpointAddress(address))
                Try
                    factory.CreateChannel().Notify(notification)
                    factory.Close()
                Catch ex As CommunicationException
                    Console.WriteLine("Notification server: {0} not reached: {1}", address, ex.Message)
                    factory.Abort()
                End Try
            Next
            Dim callbacks As List(Of IClientCallback)
            SyncLock _callbacks
                callbacks = _callbacks.Values.ToList()
            End SyncLock
            For Each callback In callbacks
                Try
                    callback.NotificationReceived(notification)
                Catch ex As CommunicationException
                End Try
            Next
        End SyncLock
    End Sub

End Class
