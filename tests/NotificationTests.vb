Imports System.ServiceModel
Imports System.Threading
Imports DocuProNotificationModule
Imports QuariRel
Imports Xunit

''' <summary>
''' These tests need no server: they exercise the log feed and notifier events in process.
''' </summary>
Public Class NotificationModuleTests

    <Fact>
    Public Sub LogFeedFormatsCustomAndReceivedMessages()
        Dim messages As New List(Of String)
        Dim handler As LogMessageObserver.NewLogEntryEventHandler = Sub(o, e) messages.Add(e.Value.Message)
        ' The event is Shared, so the handler is removed in Finally to keep later tests from
        ' adding to this list.
        AddHandler LogMessageObserver.NewLogEntry, handler
        Try
            ' The format overload fills the placeholders in order: 8750 into {0} and "vm" into
            ' {1}, giving "Port 8750 at vm".
            NotificationLogManager.LogEvent("Port {0} at {1}", 8750, "vm")
            NotificationLogManager.LogEvent(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 12 recorded"})
        Finally
            RemoveHandler LogMessageObserver.NewLogEntry, handler
        End Try
        Assert.Equal("Port 8750 at vm", messages(0))
        ' Only the start is compared, as the text after "at:" is not fixed by the test.
        Assert.StartsWith("BrateNo server sent a message of type ERecordingStatus, Package 12 recorded at:", messages(1))
    End Sub

    <Fact>
    Public Sub NotifierRaisesPackageStatusToObservers()
        Dim notifier As New BrateNoNotifier
        Dim args As New DocuProEventArgs(Of INotification)(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 3"})
        Dim received As DocuProEventArgs(Of INotification) = Nothing
        AddHandler notifier.PackageStatusNotification, Sub(s, e) received = e
        notifier.OnPackageStatusNotification(args)
        ' The notifier must pass the caller's argument object through unchanged.
        Assert.Same(args, received)
    End Sub

End Class

''' <summary>
''' Starts the stand-in notification server (stubs/NotificationServer) at the address of App.config and
''' registers the application with it, as the program does, collecting the log feed meanwhile.
''' </summary>
Public Class NotificationServerFixture
    Implements IDisposable

    ''' <summary>
    ''' Public so tests can read the server's registered client addresses.
    ''' </summary>
    Public ReadOnly Server As New NotificationServer.NotifierServer
    ''' <summary>
    ''' Holds only the messages logged while the application registers, the handler being attached
    ''' just around that call.
    ''' </summary>
    Public ReadOnly StartLog As New List(Of String)
    Private ReadOnly _host As ServiceHost

    Public Sub New()
        ' Cleared before the host opens, for the reason given in the test class constructor.
        SynchronizationContext.SetSynchronizationContext(Nothing)
        ' The returned host is kept so Dispose can close it once the class's tests end.
        _host = NotificationServer.Program.Start(Server)
        Dim handler As LogMessageObserver.NewLogEntryEventHandler = Sub(o, e) StartLog.Add(e.Value.Message)
        AddHandler LogMessageObserver.NewLogEntry, handler
        modMain.RegisterWithBrateNoServerNotification()
        RemoveHandler LogMessageObserver.NewLogEntry, handler
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing here ends the server only after every test in the class has run.
        _host.Close()
    End Sub

End Class

''' <summary>
''' All tests share one server; each constructor registers again, since a test may have unregistered
''' the client.
''' </summary>
Public Class NotificationServerTests
    Implements IClassFixture(Of NotificationServerFixture)

    Private Const ClientAddress As String = "net.tcp://127.0.0.1:8750/"
    Private ReadOnly _fixture As NotificationServerFixture

    Public Sub New(fixture As NotificationServerFixture)
        _fixture = fixture
        ' WCF dispatches the hosts' and callbacks' calls through the synchronization context they
        ' were opened under; the test runner's would have them wait for its busy threads.
        SynchronizationContext.SetSynchronizationContext(Nothing)
        ' Waiting first keeps this registration out of the listener's re-arm window left by the
        ' previous test's calls.
        Settle()
        modMain.RegisterWithBrateNoServerNotification()
    End Sub

    ''' <summary>
    ''' Mono's net.tcp listener re-arms its accept about 100 ms after it took a connection, and a connection
    ''' that comes in that moment waits until the next one: the tests space their calls to one listener.
    ''' </summary>
    Private Shared Sub Settle()
        ' 300 ms leaves margin over the re-arm delay.
        Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' Polls every 20 ms for up to 5 s, then settles and tests the condition once more, so the
    ''' result reflects the state after settling; a condition met at 60 ms returns true after about
    ''' 360 ms, and one never met returns false after about 5.3 s.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until = DateTime.Now.AddSeconds(5)
        Do Until condition() OrElse DateTime.Now > until
            Thread.Sleep(20)
        Loop
        Settle()
        Return condition()
    End Function

    <Fact>
    Public Sub ClientHostsAtLoopbackAndRegistersWithTheServer()
        Assert.Contains("Attempting to start the Client Notification Service @IP : " & ClientAddress, _fixture.StartLog)
        ' Exactly one client, the loopback address, must be registered.
        Assert.Equal({ClientAddress}, _fixture.Server.Clients)
        Dim received As New List(Of String)
        Dim handler As EventHandler(Of NotificationEventArgs) = Sub(s, e) received.Add(e.Notification.Message)
        AddHandler NotificationEventManager.BroadcastReceived, handler
        Try
            Using factory As New ChannelFactory(Of INotifierService)(ServiceBindings.TCPBindings, New EndpointAddress(ClientAddress))
                ' The raw message carries its type before the '|'; only the text after it is
                ' expected at BroadcastReceived.
                factory.CreateChannel().Notify("Broadcast|Office closes at noon")
            End Using
            ' Delivery is asynchronous over net.tcp, so the test polls instead of asserting at
            ' once.
            Assert.True(WaitFor(Function() received.Count > 0))
            Assert.Equal({"Office closes at noon"}, received)
        Finally
            RemoveHandler NotificationEventManager.BroadcastReceived, handler
        End Try
        modMain.NotificationManager.Unregister()
        ' Unregister must remove the client from the server's list, which is why every test
        ' constructor registers again.
        Assert.Empty(_fixture.Server.Clients)
        ' The closed channels leave no transaction on the thread that opened them (EF would refuse it).
        Assert.Null(Transactions.Transaction.Current)
    End Sub

    <Fact>
    Public Sub ASecondClientHostOnTheSameAddressLogsWhyItCannotStart()
        Dim log As New List(Of String)
        Dim onLog As LogMessageObserver.NewLogEntryEventHandler = Sub(o, e) log.Add(e.Value.Message)
        AddHandler LogMessageObserver.NewLogEntry, onLog
        ' Creating a second manager tries to host on the address the first client already holds,
        ' and logs the failure instead of throwing.
        Dim secondClient As New NotificationConnectionManager()
        RemoveHandler LogMessageObserver.NewLogEntry, onLog
        Assert.Contains(log, Function(message) message.StartsWith("Unable to start the Client Notification Service on IP : " & ClientAddress))
    End Sub

    <Fact>
    Public Sub NotifyReachesTheRegisteredClientOnceAsItsTypesEvent()
        ' Registering again while already registered must not make the server deliver twice; each
        ' list below must hold one message.
        modMain.RegisterWithBrateNoServerNotification()
        Settle()
        Dim packages As New List(Of String)
        Dim broadcasts As New List(Of String)
        Dim onPackage As PackageNotificationEvent = Sub(s, e) packages.Add(e.Value.Message)
        Dim onBroadcast As EventHandler(Of NotificationEventArgs) = Sub(s, e) broadcasts.Add(e.Notification.Message)
        AddHandler modMain.BrateNoNotifier.PackageStatusNotification, onPackage
        AddHandler NotificationEventManager.BroadcastReceived, onBroadcast
        Try
            modMain.NotificationManager.Notify(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 7 recorded"})
            ' Spaces the two calls, which both reach the same client listener.
            Settle()
            modMain.NotificationManager.Notify(New Notification With {.Type = NotifyType.Broadcast, .Message = "Hello"})
            ' ERecordingStatus must arrive through the notifier's package event and Broadcast
            ' through BroadcastReceived.
            Assert.True(WaitFor(Function() packages.Count > 0 AndAlso broadcasts.Count > 0))
            Assert.Equal({"Package 7 recorded"}, packages)
            Assert.Equal({"Hello"}, broadcasts)
        Finally
            RemoveHandler modMain.BrateNoNotifier.PackageStatusNotification, onPackage
            RemoveHandler NotificationEventManager.BroadcastReceived, onBroadcast
        End Try
    End Sub

    <Fact>
    Public Sub DuplexClientReceivesNotificationsWhileRegistered()
        Dim packages As New List(Of String)
        ' This client listens on its own port, apart from the application's client address.
        Using client As New NotificationClient("net.tcp://127.0.0.1:18738/", "counter-1")
            AddHandler client.ERecordingBroadcast, Sub(s, e) packages.Add(e.Notification.Message)
            client.Register()
            Settle()
            modMain.NotificationManager.Notify(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 9 rejected"})
            Assert.True(WaitFor(Function() packages.Count > 0))
            client.UnRegister()
            Settle()
            modMain.NotificationManager.Notify(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 10 rejected"})
            ' Expected to time out: after UnRegister the second notification must not arrive, so
            ' this wait takes its full 5 s.
            Assert.False(WaitFor(Function() packages.Count > 1))
        End Using
        Assert.Equal({"Package 9 rejected"}, packages)
    End Sub

End Class
