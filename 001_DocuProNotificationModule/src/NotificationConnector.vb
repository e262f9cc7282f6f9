Imports System.ServiceModel

''' <summary>
''' Sends a notification to the notification server over a short-lived channel.
''' </summary>
Public Class NotificationConnector

    ''' <summary>
    ''' A server that can't be reached drops the notification.
    ''' </summary>
    Public Shared Sub Notify(ByVal notification As INotification, ByVal serverAddress As String)
        Dim factory As New ChannelFactory(Of INotifierServer)(ServiceBindings.TCPBindings, New EndpointAddress(serverAddress))
        Try
            factory.CreateChannel().Notify(BroadcastFactory.ConvertToText(notification))
            factory.Close()
        Catch ex As CommunicationException
            factory.Abort()
        End Try
    End Sub

End Class
