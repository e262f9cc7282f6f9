Imports System.Configuration
Imports DocuProNotificationModule
Imports Utilities.OptionKeys

''' <summary>
''' The application's notification members: its notifier and its registration with the notification server.
''' </summary>
Public Module modMain
    Public BrateNoNotifier As New BrateNoNotifier

    ''' <summary>
    ''' Hosts this client's notifier endpoint on the first call.
    ''' </summary>
    Public NotificationManager As NotificationConnectionManager

    ''' <summary>
    ''' Registers with the notification server at the address and port of the settings (the server's default
    ''' port when none is set).
    ''' </summary>
    Public Sub RegisterWithBrateNoServerNotification()
        If NotificationManager Is Nothing Then NotificationManager = New NotificationConnectionManager
        Dim port = If(ConfigurationManager.AppSettings(ServiceKeys.Instance.NotificationServerPort), ServiceDefaultKeys.Instance.DefaultPort)
        NotificationManager.RegisterClient(ConfigurationManager.AppSettings(ServiceKeys.Instance.NotificationServerAddress), port)
    End Sub
End Module
