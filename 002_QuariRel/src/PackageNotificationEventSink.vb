Imports DocuProEventAggregator
Imports DocuProNotificationModule
Imports Utilities.Collections

''' <summary>
''' Represents the callback method that will handle the event raised by 
''' publishing a <see cref="INotification"/> object.
''' </summary>
Public Delegate Sub PackageNotificationEvent(ByVal sender As Object,
                                ByVal e As DocuProEventArgs(Of INotification))
