''' <summary>
''' Relays document deletions and package status notifications to subscribers: each overridable On
''' method raises its matching event, passing this notifier as the sender.
''' </summary>
Public Class BrateNoNotifier
    Public Event DocumentDeleted As DocumentDeletedEvent

    Public Event PackageStatusNotification As PackageNotificationEvent

    Public Overridable Sub OnDocumentDeletion(ByVal e As DocuProEventArgs(Of Document))
        RaiseEvent DocumentDeleted(Me, e)
    End Sub

    Public Overridable Sub OnPackageStatusNotification(ByVal e As DocuProEventArgs(Of DocuProNotificationModule.INotification))
        RaiseEvent PackageStatusNotification(Me, e)
    End Sub

End Class
