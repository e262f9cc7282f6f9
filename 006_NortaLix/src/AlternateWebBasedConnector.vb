' Connects to the alternate e-recording service through ERecordingAlternateClient and forwards
' each connector operation to the matching service call. The user name and password from
' Authentication.UserAuthenticationValidator go as plain arguments on every call, not on the
' client credentials. Callers must run Connect before any operation, because the client field
' stays Nothing until then. Disconnect closes the client first and then its inner channel.
Imports System.ServiceModel
Imports NortaLix.Authentication
Imports NortaLix.ERecordingWebAccess

Public Class AlternateWebBasedConnector
    Inherits AConnector

    ''' <summary>
    ''' Holds the open client between Connect and Disconnect. Any operation called before Connect
    ''' fails with a NullReferenceException because this is still Nothing.
    ''' </summary>
    Private _erecordingService As ERecordingAlternateClient

    Public Sub New(ByVal configurationName As String, ByVal endpointAddress As String)
        _configurationName = configurationName
        _endpointAddress = endpointAddress
    End Sub

    Public Overrides Sub Connect()
        ' Each Connect builds a new client from the configuration name and address the constructor
        ' stored, so a second Connect replaces the field with a fresh client.
        _erecordingService = New ERecordingAlternateClient(_configurationName, _endpointAddress)
        _erecordingService.Open()
    End Sub

    Public Overrides Sub Disconnect()
        If _erecordingService IsNot Nothing Then
            ' Close throws if the client has faulted, and the inner channel steps are then
            ' skipped; the client is aborted before the exception propagates.
            Try
                _erecordingService.Close()
                With _erecordingService.InnerChannel()
                    .Close()
                    .Dispose()
                End With
            Catch
                _erecordingService.Abort()
                Throw
            End Try
        End If
    End Sub

    Public Overrides Function GetDocumentTypes() As String
        ' The credentials are read at the moment of each call, so a change to
        ' UserAuthenticationValidator between calls takes effect on the next request without
        ' reconnecting.
        Return _erecordingService.GetDocumentTypes(Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function

    Public Overrides Function TransferPackage(ByVal pria_Package As String) As String
        Return _erecordingService.SubmitPackage(pria_Package, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function

    Public Overrides Function GetStatus(ByVal packageId As String) As String
        Return _erecordingService.GetStatus(packageId, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function

    Public Overrides Function RetrieveRecordedPackage(ByVal packageId As String) As String
        Return _erecordingService.RetrieveRecordedPackage(packageId, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function

    Public Overrides Function RetrieveRejectedPackage(ByVal packageId As String) As String
        Return _erecordingService.RetrieveRejectedPackage(packageId, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function

    Public Overrides Function GetDocumentTypesWithFees() As String
        Return _erecordingService.GetDocumentTypesWithFees(Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function

End Class
