' Contract for observers that attach to a BrateNoNotifier and handle received package
' notifications.
Imports DocuProNotificationModule

Public Interface IPackageObserver

    Sub AttachEvent(ByVal subject As BrateNoNotifier)

    Sub PackageReceived(ByVal sender As Object, ByVal e As DocuProEventArgs(Of INotification))
End Interface
