Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

' Stand-in for the FTP server the iDoc export uploads its zip to: a minimal FTP server (RFC 959) on
' 127.0.0.1 that takes one user's login and stores uploaded files (STOR, passive mode) under a folder of
' this machine. It answers the commands FtpWebRequest sends (USER, PASS, SYST, PWD, CWD, TYPE, PASV,
' EPSV, STOR, QUIT, ...). Start it in the host process with New FtpServer(user, password, folder, port).Start().
''' <summary>
''' An FTP server on 127.0.0.1 that stores uploads under a local folder.
''' </summary>
Public Class FtpServer
    Implements IDisposable

    Private ReadOnly _userName As String
    Private ReadOnly _password As String
    Private ReadOnly _rootFolder As String
    Private ReadOnly _port As Integer
    Private _listener As TcpListener
    Private _running As Boolean

    ''' <summary>
    ''' A server for one user on TCP port (0: any free port, see Port) storing files under rootFolder.
    ''' </summary>
    Public Sub New(userName As String, password As String, rootFolder As String, port As Integer)
        _userName = userName
        _password = password
        _rootFolder = rootFolder
        _port = port
    End Sub

    ''' <summary>
    ''' The port the server listens on.
    ''' </summary>
    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Function Start() As FtpServer
        Directory.CreateDirectory(_rootFolder)
        _listener = New TcpListener(IPAddress.Loopback, _port)
        _listener.Start()
        _running = True
        Dim thread As New Thread(AddressOf _Accept) With {.IsBackground = True}
        thread.Start()
        Return Me
    End Function

    Public Sub [Stop]()
        _running = False
        Try
            _listener.Stop()
        Catch ex As SocketException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

    Private Sub _Accept()
        While _running
            Try
                Dim client As TcpClient = _listener.AcceptTcpClient()
                Dim thread As New Thread(Sub() _Serve(client)) With {.IsBackground = True}
                thread.Start()
            Catch ex As Exception
                If Not _running Then Return
            End Try
        End While
    End Sub

    Private Sub _Serve(client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.ASCII)
            Dim writer As New StreamWriter(stream, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim user As String = Nothing
            Dim loggedIn As Boolean = False
            Dim currentFolder As String = "/"
            Dim passive As TcpListener = Nothing

            Try
                writer.WriteLine("220 Stand-in FTP server ready")

                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim space As Integer = line.IndexOf(" "c)
                    Dim command As String = If(space < 0, line, line.Substring(0, space)).ToUpperInvariant()
                    Dim argument As String = If(space < 0, String.Empty, line.Substring(space + 1))

                    If Not loggedIn AndAlso command <> "USER" AndAlso command <> "PASS" AndAlso command <> "QUIT" AndAlso command <> "FEAT" AndAlso command <> "AUTH" Then
                        writer.WriteLine("530 Please log in")
                        Continue Do
                    End If

                    Select Case command
                        Case "USER"
                            user = argument
                            writer.WriteLine("331 Password required")
                        Case "PASS"
                            loggedIn = (user = _userName AndAlso argument = _password)
                            writer.WriteLine(If(loggedIn, "230 Logged in", "530 Login incorrect"))
                        Case "SYST"
                            writer.WriteLine("215 UNIX Type: L8")
                        Case "FEAT"
                            writer.WriteLine("211 No features")
                        Case "PWD", "XPWD"
                            writer.WriteLine("257 """ & currentFolder & """ is the current directory")
                        ' The folder changes to whatever path is named, with a 250 reply even when
                        ' that folder does not exist, where an RFC 959 server answers 550; a
                        ' missing folder is created only when STOR writes into it.
                        Case "CWD"
                            currentFolder = _Combine(currentFolder, argument)
                            writer.WriteLine("250 Directory changed")
                        Case "CDUP"
                            currentFolder = _Combine(currentFolder, "..")
                            writer.WriteLine("250 Directory changed")
                        ' The argument is ignored, so TYPE A is accepted but uploads are stored
                        ' byte for byte, without the line-ending translation RFC 959 defines for
                        ' ASCII transfers.
                        Case "TYPE", "MODE", "STRU", "OPTS"
                            writer.WriteLine("200 OK")
                        Case "NOOP"
                            writer.WriteLine("200 OK")
                        Case "PASV"
                            passive = _OpenPassive(passive)
                            Dim p As Integer = CType(passive.LocalEndpoint, IPEndPoint).Port
                            writer.WriteLine(String.Format("227 Entering Passive Mode (127,0,0,1,{0},{1})", p \ 256, p Mod 256))
                        Case "EPSV"
                            passive = _OpenPassive(passive)
                            writer.WriteLine(String.Format("229 Entering Extended Passive Mode (|||{0}|)", CType(passive.LocalEndpoint, IPEndPoint).Port))
                        Case "STOR"
                            If passive Is Nothing Then
                                writer.WriteLine("425 Use PASV first")
                            Else
                                Dim target As String = _LocalPath(_Combine(currentFolder, argument))
                                Directory.CreateDirectory(Path.GetDirectoryName(target))
                                writer.WriteLine("150 Opening data connection")
                                Using data As TcpClient = passive.AcceptTcpClient()
                                    Using file As New FileStream(target, FileMode.Create)
                                        data.GetStream().CopyTo(file)
                                    End Using
                                End Using
                                passive.Stop()
                                passive = Nothing
                                writer.WriteLine("226 Transfer complete")
                            End If
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            ' Active mode (PORT), RETR, LIST, DELE and every other command not
                            ' handled above get 502, although RFC 959 counts PORT and RETR among
                            ' the commands every server must implement.
                            writer.WriteLine("502 Command not implemented")
                    End Select
                Loop
            Catch ex As IOException
            Finally
                If passive IsNot Nothing Then passive.Stop()
            End Try
        End Using
    End Sub

    Private Shared Function _OpenPassive(previous As TcpListener) As TcpListener
        If previous IsNot Nothing Then previous.Stop()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Return listener
    End Function

    ''' <summary>
    ''' The remote path of name taken from folder ("/" separated, "." and ".." resolved).
    ''' </summary>
    Private Shared Function _Combine(folder As String, name As String) As String
        Dim parts As New List(Of String)
        Dim full As String = If(name.StartsWith("/"), name, folder & "/" & name)

        For Each part In full.Split("/"c)
            If part = String.Empty OrElse part = "." Then Continue For
            If part = ".." Then
                If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
            Else
                parts.Add(part)
            End If
        Next

        Return "/" & String.Join("/", parts)
    End Function

    Private Function _LocalPath(remotePath As String) As String
        Return Path.Combine(_rootFolder, remotePath.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function

End Class
