Imports BrateNoNotificationModule

Public Interface IPackageObserver

    Sub AttachEvent(ByVal subject As BrateNoNotifier)

    ''' <summary>
    ''' Takes the same event args that OnPackageStatusNotification raises.
    ''' </summary>
    Sub PackageReceived(ByVal sender As Object, ByVal e As BrateNoEventArgs(Of INotification))
End Interface
