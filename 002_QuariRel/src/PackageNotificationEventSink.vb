Imports DocuProEventAggregator
Imports DocuProNotificationModule
Imports Utilities.Collections

''' <summary>
''' Represents the callback method that will handle the event raised by 
''' publishing a <see cref="INotification"/> object.
''' </summary>
Public Delegate Sub PackageNotificationEvent(ByVal sender As Object,
                                ByVal e As DocuProEventArgs(Of INotification))

''' <summary>
''' Represents the possible events that can be raised when a notification
''' event is published.
''' </summary>
Public Enum NotificationLogType
    ''' <summary>
    ''' Represents the event of the callback being called on the client, 
    ''' from the <see cref="NotificationChannel"/>.
    ''' </summary>
    Callback
    ''' <summary>
    ''' Represents the event of the notifier client being registered
    ''' with the notifier service.
    ''' </summary>
    Registered
    ''' <summary>
    ''' Represents when the notifier client throws an error during 
    ''' processing.
    ''' </summary>
    Errored
    ''' <summary>
    ''' Represents when the notifier client has been properly closed.
    ''' </summary>
    Closed
    ''' <summary>
    ''' Represents an event not covered with the other options available.
    ''' Use this when the event published from this client cannot be covered
    ''' by any other option.
    ''' </summary>
    Custom
End Enum
