Imports NortaLix.ERecordingWebAccess
Imports System.ServiceModel

Public Class WebBasedConnector
    Inherits AConnector

    ''' <summary>
    ''' Created only by Connect, and every service method below calls through it, so Connect must
    ''' run first or those calls fail on Nothing.
    ''' </summary>
    Private _erecordingService As ERecordingClient

    ''' <summary>
    ''' The constructor only stores the values; Connect uses them to build the client.
    ''' </summary>
    Public Sub New(ByVal configurationName As String, ByVal endpointAddress As String)
        _configurationName = configurationName
        _endpointAddress = endpointAddress
    End Sub

    Public Overrides Sub Connect()
        _erecordingService = New ERecordingClient(_configurationName, _endpointAddress)
        ' The credentials are read when Connect runs, so the client sends whatever
        ' Authentication.UserAuthenticationValidator holds at that moment.
        _erecordingService.ClientCredentials.UserName.UserName = Authentication.UserAuthenticationValidator.UserName
        _erecordingService.ClientCredentials.UserName.Password = Authentication.UserAuthenticationValidator.Password

        ' Opens the channel before any service call is made.
        _erecordingService.Open()
    End Sub

    Public Overrides Sub Disconnect()
        ' If Connect never ran, Disconnect does nothing.
        If _erecordingService IsNot Nothing Then

            Try
                _erecordingService.Close()
                ' Cleanup
                Dim serviceAsObj = DirectCast(_erecordingService.InnerChannel, IClientChannel)
                serviceAsObj.Close()
                serviceAsObj.Dispose()
            Catch
                ' If closing fails, Abort tears the client down without a graceful close, and
                ' Throw passes the original exception on to the caller.
                _erecordingService.Abort()
                Throw
            End Try
        End If
    End Sub

    Public Overrides Function GetDocumentTypes() As String
        ' This method and the ones below pass their argument straight to the service client and
        ' return its string unchanged.
        Return _erecordingService.GetDocumentTypes()
    End Function

    Public Overrides Function TransferPackage(ByVal pria_Package As String) As String
        Return _erecordingService.SubmitPackage(pria_Package)
    End Function

    Public Overrides Function GetStatus(packageId As String) As String
        Return _erecordingService.GetStatus(packageId)
    End Function

    Public Overrides Function RetrieveRecordedPackage(packageId As String) As String
        Return _erecordingService.RetrieveRecordedPackage(packageId)
    End Function
    Public Overrides Function RetrieveRejectedPackage(packageId As String) As String
        Return _erecordingService.RetrieveRejectedPackage(packageId)
    End Function


End Class
