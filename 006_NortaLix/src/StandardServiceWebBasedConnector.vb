''' <summary>Connector that consumes the standard eRecording web service.</summary>
Public Class StandardServiceWebBasedConnector
  Inherits AConnector

  ''' <summary>Service client we are connecting to.</summary>
  Private _erecordingService As WebService.ERecordingClient

  ''' <summary>Creates an instance of type StandardServiceWebBasedConnector.</summary>
  ''' <param name="configurationName">Name (as it appears in the configuration file) of the endpoint.</param>
  ''' <param name="endpointAddress">Location of the service.</param>
  Public Sub New(ByVal configurationName As String, ByVal endpointAddress As String)
    _configurationName = configurationName
    _endpointAddress = endpointAddress
  End Sub

  ''' <summary>Creates and opens a connection with the service.</summary>
  Public Overrides Sub Connect()
    If Not String.IsNullOrWhiteSpace(_endpointAddress) Then
      _erecordingService = New WebService.ERecordingClient(_configurationName, _endpointAddress)
    Else
      _erecordingService = New WebService.ERecordingClient(_configurationName)
    End If
    _erecordingService.ClientCredentials.UserName.UserName = Authentication.UserAuthenticationValidator.UserName
    _erecordingService.ClientCredentials.UserName.Password = Authentication.UserAuthenticationValidator.Password
    _erecordingService.Open()
  End Sub

  ''' <summary>Closes the connection with the service.</summary>
  Public Overrides Sub Disconnect()
    If _erecordingService IsNot Nothing Then
      Try
        _erecordingService.Close()
        With _erecordingService.InnerChannel
          .Close()
          .Dispose()
        End With
      Catch ex As System.ServiceModel.CommunicationException
        _erecordingService.Abort()
      Catch ex As System.TimeoutException
        _erecordingService.Abort()
      Catch
        _erecordingService.Abort()
        Throw
      End Try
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
