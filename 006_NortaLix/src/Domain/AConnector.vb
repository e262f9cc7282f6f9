' Base connector around an ERecordingPluginClient service client. Connect must run first to build
' the client, from the constructor's configuration name and endpoint or else from the default
' configuration. Each package or lookup call then forwards to that client with the user name and
' password from Authentication.UserAuthenticationValidator, and Disconnect ends the channel.
Namespace Domain
Public MustInherit Class AConnector
    Private ReadOnly _isManuallyConfigured As Boolean = False
    Protected ConfigurationName As String = String.Empty
    Protected EndpointAddress As String = String.Empty
    Protected BrateNoServer As ERecordingPluginClient


    Protected Sub New()
    End Sub


    Protected Sub New(ByVal configName As String, ByVal endpointAddress As String)
        ' Both values must be non-empty; otherwise the connector keeps the default client
        ' configuration in Connect.
        If String.IsNullOrEmpty(configName) OrElse String.IsNullOrEmpty(endpointAddress) Then Return

        _isManuallyConfigured = True
        ConfigurationName = configName
        Me.EndpointAddress = endpointAddress
    End Sub


    Public Overridable Sub Connect()
        ' Abort drops any earlier channel at once, even a faulted one, before a new client
        ' replaces it.
        If BrateNoServer IsNot Nothing Then CType(BrateNoServer.InnerChannel, System.ServiceModel.ICommunicationObject).Abort()
        BrateNoServer = Nothing

        If _isManuallyConfigured Then
            BrateNoServer = New ERecordingPluginClient(ConfigurationName, EndpointAddress)
        Else
            BrateNoServer = New ERecordingPluginClient()
        End If

        ' Credentials are copied onto the client at connect time; the service calls below also
        ' pass the current user name and password as arguments.
        BrateNoServer.ClientCredentials.UserName.UserName = Authentication.UserAuthenticationValidator.UserName
        BrateNoServer.ClientCredentials.UserName.Password = Authentication.UserAuthenticationValidator.Password
    End Sub


    Public Overridable Function TransferPackage(ByVal priaPackage As String) As String
        Return BrateNoServer.SubmitPackage(priaPackage, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function


    Public Overridable Function GetStatus(ByVal packageId As String) As String
        Return BrateNoServer.GetStatus(packageId, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function


    Public Overridable Function RetrieveRecordedPackage(ByVal packageId As String) As String
        Return BrateNoServer.RetrieveRecordedPackage(packageId, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function


    Public Overridable Function RetrieveRejectedPackage(ByVal packageId As String) As String
        Return BrateNoServer.RetrieveRejectedPackage(packageId, Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function


    Public Overridable Function GetDocumentTypes() As String
        Return BrateNoServer.GetDocumentTypes(Authentication.UserAuthenticationValidator.UserName, Authentication.UserAuthenticationValidator.Password)
    End Function


    Public Overridable Sub Disconnect()
        ' Close shuts the channel down gracefully; if it fails, the channel is aborted and the
        ' exception is rethrown, and the channel is disposed either way.
        Try
            CType(BrateNoServer.InnerChannel, System.ServiceModel.ICommunicationObject).Close()
        Catch
            CType(BrateNoServer.InnerChannel, System.ServiceModel.ICommunicationObject).Abort()
            Throw
        Finally
            BrateNoServer.InnerChannel.Dispose()
        End Try
    End Sub
End Class
End Namespace
