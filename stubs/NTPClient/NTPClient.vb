Imports System.Net
Imports System.Net.Sockets

' Stand-in for the NTPClient library (NTPClient.NTPClient), which no registry serves: a plain SNTP client
' (RFC 4330) over UDP as the files call it: New(host), Connect(False), TransmitTimestamp. The host may carry
' a port ("127.0.0.1:10123"); without one it is 123.
Namespace NTPClient

    ''' <summary>
    ''' Asks one time server for the time with a single SNTP request.
    ''' </summary>
    Public Class NTPClient

        Private Const _defaultPort As Integer = 123
        Private Const _timeoutMilliseconds As Integer = 5000
        Private Shared ReadOnly _ntpEpoch As New DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc)

        Private ReadOnly _host As String
        Private ReadOnly _port As Integer

        Public Sub New(host As String)
            If String.IsNullOrWhiteSpace(host) Then Throw New ArgumentNullException(NameOf(host))
            Dim colon As Integer = host.LastIndexOf(":"c)
            If colon > 0 AndAlso host.IndexOf(":"c) = colon Then
                _host = host.Substring(0, colon)
                _port = Integer.Parse(host.Substring(colon + 1))
            Else
                _host = host
                _port = _defaultPort
            End If
        End Sub

        ''' <summary>
        ''' The server's transmit time of its answer, in local time.
        ''' </summary>
        Public ReadOnly Property TransmitTimestamp As DateTime

        ''' <summary>
        ''' Sends the request and reads the answer. Setting this machine's clock from it
        ''' (updateSystemTime True) is not supported.
        ''' </summary>
        Public Sub Connect(updateSystemTime As Boolean)
            If updateSystemTime Then Throw New NotSupportedException("Setting the system clock is not supported.")

            Dim request(47) As Byte
            ' Leap indicator 0, version 3, mode 3 (client).
            request(0) = &H1B
            Dim address As IPAddress = Nothing
            If Not IPAddress.TryParse(_host, address) Then
                address = Dns.GetHostAddresses(_host).First(Function(a) a.AddressFamily = AddressFamily.InterNetwork)
            End If
            Using client As New UdpClient(address.AddressFamily)
                client.Client.ReceiveTimeout = _timeoutMilliseconds
                client.Connect(address, _port)
                client.Send(request, request.Length)
                Dim remote As New IPEndPoint(IPAddress.Any, 0)
                Dim answer As Byte() = client.Receive(remote)
                If answer.Length < 48 Then Throw New InvalidOperationException("The time server's answer is too short.")
                Dim mode As Integer = answer(0) And 7
                If mode <> 4 AndAlso mode <> 5 Then Throw New InvalidOperationException("The time server did not answer as a server.")
                _TransmitTimestamp = _ReadTimestamp(answer, 40).ToLocalTime()
            End Using
        End Sub

        Private Shared Function _ReadTimestamp(data As Byte(), offset As Integer) As DateTime
            Dim seconds As ULong = (CULng(data(offset)) << 24) Or (CULng(data(offset + 1)) << 16) Or (CULng(data(offset + 2)) << 8) Or data(offset + 3)
            Dim fraction As ULong = (CULng(data(offset + 4)) << 24) Or (CULng(data(offset + 5)) << 16) Or (CULng(data(offset + 6)) << 8) Or data(offset + 7)
            Dim milliseconds As Double = seconds * 1000.0 + fraction * 1000.0 / 4294967296.0
            Return _ntpEpoch.AddMilliseconds(milliseconds)
        End Function

    End Class

End Namespace
