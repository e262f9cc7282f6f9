Imports DocuProNotificationModule
Imports QuariRel
Imports Xunit

Public Class NotificationModuleTests

    <Fact>
    Public Sub DefaultKeysNameTheServerOptions()
        Dim keys = ServiceDefaultKeys.Instance
        Assert.Same(keys, ServiceDefaultKeys.Instance)
        Assert.Equal({"8737", "NotificationServerAddress", "NotificationServerPort", "2"}, {keys.DefaultPort, keys.ServerAddressKey, keys.ServerPortKey, keys.DefaultHeartbeatInterval})
        Assert.True(keys.StoreAddressWhenChanged)
    End Sub

    <Fact>
    Public Sub LogFeedFormatsCustomAndReceivedMessages()
        Dim messages As New List(Of String)
        Dim handler As LogMessageObserver.NewLogEntryEventHandler = Sub(o, e) messages.Add(e.Value.Message)
        AddHandler LogMessageObserver.NewLogEntry, handler
        Try
            NotificationLogManager.LogEvent("Port {0} at {1}", 8750, "vm")
            NotificationLogManager.LogEvent(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 12 recorded"})
        Finally
            RemoveHandler LogMessageObserver.NewLogEntry, handler
        End Try
        Assert.Equal("Port 8750 at vm", messages(0))
        Assert.StartsWith("BrateNo server sent a message of type ERecordingStatus, Package 12 recorded at:", messages(1))
    End Sub

    <Fact>
    Public Sub NotifierRaisesPackageStatusToObservers()
        Dim notifier As New BrateNoNotifier
        Dim args As New DocuProEventArgs(Of INotification)(New Notification With {.Type = NotifyType.ERecordingStatus, .Message = "Package 3"})
        Dim received As DocuProEventArgs(Of INotification) = Nothing
        AddHandler notifier.PackageStatusNotification, Sub(s, e) received = e
        notifier.OnPackageStatusNotification(args)
        Assert.Same(args, received)
    End Sub

End Class
