Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets

Namespace Utilities.Networking

    Public Class IPNetworking

        ''' <summary>
        ''' The first IPv4 address the host name resolves to; this machine's own name resolves to the
        ''' appSettings "MachineIPV4Address" when that is set.
        ''' </summary>
        Public Shared Function GetIPV4Address(ByVal hostName As String) As String
            Dim machineAddress = ConfigurationManager.AppSettings("MachineIPV4Address")
            If hostName = Environment.MachineName AndAlso Not String.IsNullOrEmpty(machineAddress) Then Return machineAddress
            Return Dns.GetHostAddresses(hostName).First(Function(a) a.AddressFamily = AddressFamily.InterNetwork).ToString()
        End Function

        ''' <summary>
        ''' The net.tcp address of a server at the given host and port.
        ''' </summary>
        Public Shared Function ResolveTCPServer(ByVal ipAddress As String, ByVal port As Integer) As String
            Return String.Format("net.tcp://{0}:{1}/", GetIPV4Address(ipAddress), port)
        End Function

    End Class

End Namespace
