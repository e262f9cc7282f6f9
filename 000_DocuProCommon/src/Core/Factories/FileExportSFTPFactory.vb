Imports System.IO
Imports DocuProCommon.Enums
Imports Renci.SshNet

Namespace DocuProCommon.Core.Factories

    ''' <summary>
    ''' Uploads an export file to an SFTP server with SSH.NET (password login).
    ''' </summary>
    Public Class FileExportSFTPFactory
        Inherits AExternalFactory

        ''' <summary>
        ''' This port is used when the address has no ":port" part after the host.
        ''' </summary>
        Private Const _defaultPort As Integer = 22

        Public Sub New(connectionString As String, fileName As String, credential As FTPCredential)
            MyBase.New(connectionString, fileName, credential)
        End Sub

        Public Overrides Function Send(data As MemoryStream, conversionType As ExternalFactoryConversionType, mode As FTPMode) As AExportResult
            Try
                ' The address is "host[:port][/remote/folder]".
                Dim address As String = _credential.Address.Trim()

                If address.StartsWith("sftp://", StringComparison.OrdinalIgnoreCase) Then
                    address = address.Substring(7)
                End If

                Dim slash As Integer = address.IndexOf("/"c)
                Dim hostAndPort As String = If(slash < 0, address, address.Substring(0, slash))
                ' Everything from the first slash on is the remote folder, minus trailing slashes.
                ' For example, "host:2222/out/" gives the host part "host:2222" and the folder
                ' "/out".
                Dim remoteFolder As String = If(slash < 0, String.Empty, address.Substring(slash).TrimEnd("/"c))
                Dim host As String = hostAndPort
                Dim port As Integer = _defaultPort
                Dim colon As Integer = hostAndPort.LastIndexOf(":"c)

                ' A colon at position 0 is not taken as a port separator. A port that is not a
                ' whole number makes Integer.Parse throw, and the catch below turns that into a
                ' failed result.
                If colon > 0 Then
                    host = hostAndPort.Substring(0, colon)
                    port = Integer.Parse(hostAndPort.Substring(colon + 1))
                End If

                Using client As New SftpClient(host, port, _credential.Username, _credential.Password)
                    client.Connect()

                    ' ToArray copies the whole buffer whatever the caller's stream position is.
                    ' The upload therefore always starts at byte 0, and the caller's stream is
                    ' left untouched.
                    Using content As New MemoryStream(data.ToArray())
                        ' An existing remote file is overwritten. With no folder, the bare file
                        ' name is sent as a relative path.
                        client.UploadFile(content, If(remoteFolder.Length = 0, _fileName, remoteFolder & "/" & _fileName), True)
                    End Using

                    client.Disconnect()
                End Using

                Return New ExportResult With {.Successful = True, .Message = "Upload complete."}
            Catch ex As Exception
                Return _FailedResult(ex)
            End Try
        End Function

    End Class

End Namespace
