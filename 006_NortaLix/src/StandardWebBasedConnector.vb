' Connects to the standard e-recording service through ERecordingClient and forwards each
' connector operation to the matching service call. The user name and password are set on the
' client credentials before the client opens. Connect must come before every operation, and
' TransferPackage maps to the service's SubmitPackage.
Imports System.ServiceModel
Imports NortaLix.Authentication
Imports NortaLix.ERecordingWebAccess

Public Class StandardWebBasedConnector
    Inherits AConnector

    Private _erecordingService As ERecordingClient

    Public Sub New(ByVal configurationName As String, ByVal endpointAddress As String)
        _configurationName = configurationName
        _endpointAddress = endpointAddress
    End Sub

    Public Overrides Sub Connect()
        _erecordingService = New ERecordingClient(_configurationName, _endpointAddress)
        ' Set before Open because a client's credentials become read-only once it is opened.
        _erecordingService.ClientCredentials.UserName.UserName = Authentication.UserAuthenticationValidator.UserName
        _erecordingService.ClientCredentials.UserName.Password = Authentication.UserAuthenticationValidator.Password
        _erecordingService.Open()
    End Sub

    Public Overrides Sub Disconnect()
        If _erecordingService IsNot Nothing Then
            ' No exception is caught here. If Close throws, for example on a faulted client, the
            ' inner channel steps are skipped and the exception reaches the caller.
            _erecordingService.Close()
            With _erecordingService.InnerChannel
                .Close()
                .Dispose()
            End With
        End If
    End Sub

    Public Overrides Function GetDocumentTypes() As String
        Return _erecordingService.GetDocumentTypes()
    End Function

    Public Overrides Function GetDocumentTypesWithFees() As String
        Return _erecordingService.GetDocumentTypesWithFees()
    End Function

    Public Overrides Function TransferPackage(ByVal pria_Package As String) As String
        Return _erecordingService.SubmitPackage(pria_Package)
    End Function

    Public Overrides Function GetStatus(ByVal packageId As String) As String
        Return _erecordingService.GetStatus(packageId)
    End Function

    Public Overrides Function RetrieveRecordedPackage(ByVal packageId As String) As String
        Return _erecordingService.RetrieveRecordedPackage(packageId)
    End Function

    Public Overrides Function RetrieveRejectedPackage(ByVal packageId As String) As String
        Return _erecordingService.RetrieveRejectedPackage(packageId)
    End Function

End Class
