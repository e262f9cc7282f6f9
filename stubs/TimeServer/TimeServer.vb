Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' Stand-in for the outside time servers the code asks (an NTP server, the RFC 868 time servers): answers
' SNTP (RFC 4330) on a UDP port and the time protocol (RFC 868: the seconds since 1900 as four bytes, big
' endian) on a TCP and a UDP port, on loopback, with this machine's clock plus an offset. Start it in the
' host process with New TimeServer(sntpPort, timePort).Start() (the real ports are 123 and 37).
''' <summary>
''' A time server on 127.0.0.1 for SNTP and the RFC 868 time protocol.
''' </summary>
Public Class TimeServer
    Implements IDisposable

    Private Shared ReadOnly _epoch As New DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc)

    Private ReadOnly _sntpPort As Integer
    Private ReadOnly _timePort As Integer
    Private _sntpListener As UdpClient
    Private _timeUdpListener As UdpClient
    Private _timeTcpListener As TcpListener
    Private _running As Boolean

    ''' <summary>
    ''' A server for SNTP on UDP sntpPort and RFC 868 on TCP and UDP timePort; a port of 0 is not served.
    ''' </summary>
    Public Sub New(sntpPort As Integer, timePort As Integer)
        _sntpPort = sntpPort
        _timePort = timePort
    End Sub

    ''' <summary>
    ''' Added to this machine's clock in every answer.
    ''' </summary>
    Public Property Offset As TimeSpan

    ''' <summary>
    ''' How many requests the server has answered.
    ''' </summary>
    Public ReadOnly Property RequestCount As Integer
        Get
            Return _requestCount
        End Get
    End Property
    Private _requestCount As Integer

    Public Function Start() As TimeServer
        _running = True
        If _sntpPort > 0 Then
            _sntpListener = New UdpClient(New IPEndPoint(IPAddress.Loopback, _sntpPort))
            _StartThread(AddressOf _ServeSntp)
        End If
        If _timePort > 0 Then
            _timeUdpListener = New UdpClient(New IPEndPoint(IPAddress.Loopback, _timePort))
            _StartThread(AddressOf _ServeTimeUdp)
            _timeTcpListener = New TcpListener(IPAddress.Loopback, _timePort)
            _timeTcpListener.Start()
            _StartThread(AddressOf _ServeTimeTcp)
        End If
        Return Me
    End Function

    Public Sub [Stop]()
        _running = False
        If _sntpListener IsNot Nothing Then _sntpListener.Close()
        If _timeUdpListener IsNot Nothing Then _timeUdpListener.Close()
        If _timeTcpListener IsNot Nothing Then _timeTcpListener.Stop()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

    Private Shared Sub _StartThread(work As ThreadStart)
        Dim thread As New Thread(work) With {.IsBackground = True}
        thread.Start()
    End Sub

    Private ReadOnly Property _Now As DateTime
        Get
            Return DateTime.UtcNow.Add(Offset)
        End Get
    End Property

    Private Sub _ServeSntp()
        While _running
            Try
                Dim remote As New IPEndPoint(IPAddress.Any, 0)
                Dim request As Byte() = _sntpListener.Receive(remote)
                If request.Length < 48 Then Continue While
                Dim received As DateTime = _Now
                Dim answer(47) As Byte
                ' Leap indicator 0, the client's version, mode 4 (server); stratum 1, poll as asked, precision 2^-20.
                answer(0) = CByte((request(0) And &H38) Or 4)
                answer(1) = 1
                answer(2) = request(2)
                answer(3) = &HEC
                ' Reference id "LOCL".
                answer(12) = AscW("L"c) : answer(13) = AscW("O"c) : answer(14) = AscW("C"c) : answer(15) = AscW("L"c)
                _WriteTimestamp(answer, 16, received)
                ' Originate timestamp: the client's transmit timestamp.
                Array.Copy(request, 40, answer, 24, 8)
                _WriteTimestamp(answer, 32, received)
                _WriteTimestamp(answer, 40, _Now)
                _sntpListener.Send(answer, answer.Length, remote)
                Interlocked.Increment(_requestCount)
            Catch ex As Exception When Not _running
                Return
            Catch ex As Exception
                ' A client gone before the answer; go on.
            End Try
        End While
    End Sub

    Private Sub _ServeTimeUdp()
        While _running
            Try
                Dim remote As New IPEndPoint(IPAddress.Any, 0)
                _timeUdpListener.Receive(remote)
                Dim answer As Byte() = _TimeProtocolAnswer()
                _timeUdpListener.Send(answer, answer.Length, remote)
                Interlocked.Increment(_requestCount)
            Catch ex As Exception When Not _running
                Return
            Catch ex As Exception
            End Try
        End While
    End Sub

    Private Sub _ServeTimeTcp()
        While _running
            Try
                Using client As TcpClient = _timeTcpListener.AcceptTcpClient()
                    Dim answer As Byte() = _TimeProtocolAnswer()
                    client.GetStream().Write(answer, 0, answer.Length)
                    Interlocked.Increment(_requestCount)
                End Using
            Catch ex As Exception When Not _running
                Return
            Catch ex As Exception
            End Try
        End While
    End Sub

    Private Function _TimeProtocolAnswer() As Byte()
        Dim seconds As UInteger = CUInt(Math.Floor((_Now - _epoch).TotalSeconds) Mod 4294967296.0)
        Return {CByte(seconds >> 24), CByte((seconds >> 16) And &HFF), CByte((seconds >> 8) And &HFF), CByte(seconds And &HFF)}
    End Function

    Private Shared Sub _WriteTimestamp(data As Byte(), offset As Integer, time As DateTime)
        Dim ticks As Long = (time - _epoch).Ticks
        Dim seconds As ULong = CULng(ticks \ TimeSpan.TicksPerSecond)
        Dim fraction As ULong = CULng((ticks Mod TimeSpan.TicksPerSecond) * 4294967296.0 / TimeSpan.TicksPerSecond)
        For i As Integer = 0 To 3
            data(offset + i) = CByte((seconds >> (24 - 8 * i)) And &HFF)
            data(offset + 4 + i) = CByte((fraction >> (24 - 8 * i)) And &HFF)
        Next
    End Sub

End Class
