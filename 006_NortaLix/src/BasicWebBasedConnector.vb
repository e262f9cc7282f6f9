' Connects to the basic e-recording service through ERecordingBasicClient and forwards each
' connector operation to it. The user name and password are placed on the client credentials once,
' in Connect, so the operation calls carry only their payload. Connect must run before any
' operation. Disconnect closes the client, aborting it on a communication or timeout failure, and
' then closes and disposes its inner channel.
Imports System.ServiceModel
Imports NortaLix.Authentication
Imports NortaLix.ERecordingWebAccess

Public Class BasicWebBasedConnector
    Inherits AConnector

    Private _erecordingService As ERecordingBasicClient

    Public Sub New(ByVal configurationName As String, ByVal endpointAddress As String)
        _configurationName = configurationName
        _endpointAddress = endpointAddress
    End Sub

    Public Overrides Sub Connect()
        _erecordingService = New ERecordingBasicClient(_configurationName, _endpointAddress)
        ' Credentials are set before Open because a WCF client's credentials cannot be changed
        ' once it has been opened. A later change to UserAuthenticationValidator reaches the
        ' service only after a new Connect.
        _erecordingService.ClientCredentials.UserName.UserName = Authentication.UserAuthenticationValidator.UserName
        _erecordingService.ClientCredentials.UserName.Password = Authentication.UserAuthenticationValidator.Password
        _erecordingService.Open()
    End Sub

    Public Overrides Sub Disconnect()
        If _erecordingService IsNot Nothing Then
            Try
                _erecordingService.Close()
            Catch ex As CommunicationException
                _erecordingService.Abort()
            Catch ex As System.TimeoutException
                _erecordingService.Abort()
            End Try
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
