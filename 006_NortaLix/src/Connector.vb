#Region "Configured Portal Connector"

''' <summary>Responsible for creating a connection with a cap.</summary>
''' <remarks>You will inherit from this class to create new connectors.</remarks>
Public MustInherit Class AConnector

#Region "Protected Member Variables."

  ''' <summary>Whether this connector is manually configured or not.</summary>
  Private _isManuallyConfigured As Boolean = False

  ''' <summary>Name (configuration Value) of the configuration in the config file.</summary>
  Protected _configurationName As String = String.Empty

  ''' <summary>Endpoint Address of the plugin to be used.</summary>
  Protected _endpointAddress As String = String.Empty


  ''' <summary>Plugin we are connecting to.</summary>
  Protected _brateNoServer As ERecordingPluginClient

#End Region

#Region "Constructors."

  ''' <summary>Creates an instance of type AConnector.</summary>
  Protected Sub New()
  End Sub

  ''' <summary>Creates an instance of type AConnector.</summary>
  ''' <param name="configName">Name (as it appears in the configuration file) of the endpoint address we want to consume.</param>
  ''' <param name="endpointAddress">Location of the underlying plugin.</param>
  Protected Sub New(ByVal configName As String, ByVal endpointAddress As String)
    If (Not String.IsNullOrEmpty(configName) AndAlso
      Not String.IsNullOrEmpty(endpointAddress)) Then
      _isManuallyConfigured = True
      _configurationName = configName
      _endpointAddress = endpointAddress
    ElseIf (Not String.IsNullOrEmpty(configName) AndAlso
      String.IsNullOrEmpty(endpointAddress)) Then
      _isManuallyConfigured = True
      _configurationName = configName
      'We get the configuration from the Web.Config file
    End If
  End Sub

#End Region

#Region "Public Overridable Methods."

  ''' <summary>Creates a connection with the eRecording Plugin.</summary>
  Public Overridable Sub Connect()
    _brateNoServer = Nothing
    If _isManuallyConfigured Then
      ' If endpointAddress is not provided, we assume that we have an implementation that implements IERecordingPlugin
      If Not String.IsNullOrWhiteSpace(_endpointAddress) Then
        _brateNoServer = New ERecordingPluginClient(_configurationName, _endpointAddress)
      Else
        _brateNoServer = New ERecordingPluginClient(_configurationName)
      End If

    Else
      _brateNoServer = New ERecordingPluginClient()

    End If
    _brateNoServer.ClientCredentials.UserName.UserName = Authentication.UserAuthenticationValidator.UserName
    _brateNoServer.ClientCredentials.UserName.Password = Authentication.UserAuthenticationValidator.Password
  End Sub

#End Region

#Region "Public Functions"

  ''' <summary>Sends the PRIA package to BrateNo to processing.</summary>
  ''' <param name="pria_Package">The pria package with be transported.</param>
  ''' <returns>A package identifier. For subsequent status check.</returns>
  Public Overridable Function TransferPackage(ByVal pria_Package As String) As String

    Return _brateNoServer.SubmitPackage(pria_Package, Authentication.UserAuthenticationValidator.UserName,
                                        Authentication.UserAuthenticationValidator.Password)
  End Function


  ''' <summary>Gets the status of the underlying package sent for processing.</summary>
  ''' <param name="packageId">Identifier for the package we want to get Detailed status for.</param>
  ''' <returns>The status of the package to be sent.</returns>
  Public Overridable Function GetStatus(ByVal packageId As String) As String
    Return _brateNoServer.GetStatus(packageId, Authentication.UserAuthenticationValidator.UserName,
                                    Authentication.UserAuthenticationValidator.Password)
  End Function

  ''' <summary>Retrieves the recorded PRIA package.</summary>
  ''' <param name="packageId">Identifier for the package we want to retrieve.</param>
  ''' <returns>The PRIA package retrieved.</returns>
  Public Overridable Function RetrieveRecordedPackage(ByVal packageId As String) As String
    Return _brateNoServer.RetrieveRecordedPackage(packageId, Authentication.UserAuthenticationValidator.UserName,
                                                  Authentication.UserAuthenticationValidator.Password)
  End Function


  ''' <summary>Retrieves the rejected PRIA package.</summary>
  ''' <param name="packageId">Identifier for the package we want to retrieve.</param>
  ''' <returns>The PRIA package retrieved.</returns>
  Public Overridable Function RetrieveRejectedPackage(ByVal packageId As String) As String
    Return _brateNoServer.RetrieveRejectedPackage(packageId, Authentication.UserAuthenticationValidator.UserName,
                                                  Authentication.UserAuthenticationValidator.Password)
  End Function


  ''' <summary>Retrieves the list of all Document Types allowed by the Recorder.</summary>
  ''' <returns>The serialized list of Document Types</returns>
  Public Overridable Function GetDocumentTypes() As String
    Return _brateNoServer.GetDocumentTypes(Authentication.UserAuthenticationValidator.UserName,
                                           Authentication.UserAuthenticationValidator.Password)
  End Function

  ''' <summary>Retrieves the list of all Document Types allowed by the Recorder, with their fees.</summary>
  ''' <returns>The serialized list of Document Types</returns>
  Public Overridable Function GetDocumentTypesWithFees() As String
    Return _brateNoServer.GetDocumentTypesWithFees(Authentication.UserAuthenticationValidator.UserName,
                                                   Authentication.UserAuthenticationValidator.Password)
  End Function

  ''' <summary>Checks if we can connect to the plugin.</summary>
  ''' <remarks>A web service connector holds no plugin client: a call to its service answers, and a refusal gives False.</remarks>
  Public Overridable Function CanConnect() As Boolean
    If _brateNoServer Is Nothing Then
      Try
        Return GetDocumentTypes() IsNot Nothing
      Catch ex As System.ServiceModel.FaultException
        Return False
      End Try
    End If
    Return _brateNoServer.CanConnect(Authentication.UserAuthenticationValidator.UserName,
                                     Authentication.UserAuthenticationValidator.Password)
  End Function

#End Region

#Region "Disconnectors."

  ''' <summary>Notifies the server that we are done and to close all connections.</summary>
  Public Overridable Sub Disconnect()
    _brateNoServer.InnerChannel.Close()
    _brateNoServer.InnerChannel.Dispose()
  End Sub

#End Region

End Class
#End Region
