' Stand-in for the notification server program: hosts NotifierServer over net.tcp at the address and port
' of its settings (appSettings NotificationServerAddress / NotificationServerPort): the INotifierServer
' contract at that port, the duplex contract at the next port (Mono listens once per endpoint).
Imports System.Configuration
Imports System.ServiceModel
Imports DocuProNotificationModule
Imports Utilities.Networking
Imports Utilities.OptionKeys

Public Module Program

    Public Function Start(ByVal server As NotifierServer) As ServiceHost
        Dim port = If(ConfigurationManager.AppSettings(ServiceKeys.Instance.NotificationServerPort), ServiceDefaultKeys.Instance.DefaultPort)
        Dim address = ConfigurationManager.AppSettings(ServiceKeys.Instance.NotificationServerAddress)
        Dim host As New ServiceHost(server)
        host.AddServiceEndpoint(GetType(INotifierServer), ServiceBindings.TCPBindings, IPNetworking.ResolveTCPServer(address, CInt(port)))
        host.AddServiceEndpoint(GetType(ICommunicatorService), ServiceBindings.TCPBindings, IPNetworking.ResolveTCPServer(address, CInt(port) + 1))
        host.Open()
        Return host
    End Function

    Public Sub Main()
        Dim host = Start(New NotifierServer)
        Console.WriteLine("Notification server listening at {0} and {1}; press Enter to stop.", host.Description.Endpoints(0).Address, host.Description.Endpoints(1).Address)
        Console.ReadLine()
        host.Close()
    End Sub

End Module
