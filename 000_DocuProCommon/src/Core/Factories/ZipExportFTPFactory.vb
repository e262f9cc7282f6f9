Imports System.IO
Imports System.Net
Imports DocuProCommon.Enums

Namespace DocuProCommon.Core.Factories

    ''' <summary>
    ''' Uploads an export file (the zip or one of its segments) to an FTP server with the framework's FtpWebRequest.
    ''' </summary>
    Public Class ZipExportFTPFactory
        Inherits AExternalFactory

        Public Sub New(connectionString As String, fileName As String, credential As FTPCredential)
            MyBase.New(connectionString, fileName, credential)
        End Sub

        Public Overrides Function Send(data As MemoryStream, conversionType As ExternalFactoryConversionType, mode As FTPMode) As AExportResult
            Try
                ' Trailing slashes are trimmed so that exactly one slash joins the folder and the
                ' file name.
                Dim address As String = _credential.Address.Trim().TrimEnd("/"c)

                If Not address.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then
                    address = "ftp://" & address
                End If

                Dim request As FtpWebRequest = CType(WebRequest.Create(New Uri(address & "/" & _fileName)), FtpWebRequest)
                ' The whole buffer is sent whatever the stream's position is, and its byte count
                ' is declared up front as the content length.
                Dim content As Byte() = data.ToArray()

                request.Method = WebRequestMethods.Ftp.UploadFile
                request.Credentials = New NetworkCredential(_credential.Username, _credential.Password)
                ' Binary mode sends the bytes unchanged; any other mode uses an ASCII transfer.
                request.UseBinary = (mode = FTPMode.Binary)
                request.UsePassive = True
                ' The transfer uses passive mode, and the control connection closes after this one
                ' upload.
                request.KeepAlive = False
                request.ContentLength = content.Length

                Using requestStream As Stream = request.GetRequestStream()
                    requestStream.Write(content, 0, content.Length)
                End Using

                ' The upload only completes when GetResponse returns; the server's status text
                ' becomes the result's message.
                Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                    Return New ExportResult With {.Successful = True, .Message = response.StatusDescription}
                End Using
            Catch ex As Exception
                ' A bad address, a refused login or a network error comes back as a failed result
                ' instead of being thrown.
                Return _FailedResult(ex)
            End Try
        End Function

    End Class

End Namespace
