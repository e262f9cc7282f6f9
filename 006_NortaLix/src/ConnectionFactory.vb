#Region "Configured Portal Connection Factory."

''' <summary>This class creates a specialized type of connector based on the type specified.</summary>
''' <remarks>Use this class to create connections using Factory Pattern.</remarks>
Public Class ConnectionFactory

  Private Shared _connector As AConnector
  Private Shared _address As String = String.Empty
  Private Shared _configurationName As String = String.Empty

  ''' <summary>Retrieves a plugin based on the pluginname provided.</summary>
  ''' <param name="fipsCode">Fips code of customer.</param>
  ''' <returns>Connector based on the pluginName provided.</returns>
  ''' <remarks>
  ''' Use this static method in a class to directly retrieve a plugin based on the PluginName provided.
  ''' The plugin name matches the name of the plugin Dll file on the server.
  ''' This method should only be used when Portal_Settings is contained on the Web.Settings file.
  ''' </remarks>
  Public Overloads Shared Function Connection(ByVal fipsCode As String) As AConnector
    'We don't support this in the Portal.
    If PortalSettings.IsPortal Then Throw New NotImplementedException("Factory Pattern for ConnectionFactory is not implemented.")
    Return _connector
  End Function

  ''' <summary>Retrieves a plugin based on the pluginname provided.</summary>
  ''' <param name="configurationName">The name of the endpoint configuration and name of the plugin.</param>
  ''' <param name="endpointAddress">The physical address of the plugin.</param>
  ''' <returns>Connector based on the pluginName provided.</returns>
  ''' <remarks>
  ''' Use this static method in a class to directly retrieve a plugin based on the PluginName provided.
  ''' The plugin name matches the name of the plugin Dll file on the server.
  ''' </remarks>
  Public Overloads Shared Function Connection(ByVal configurationName As String, ByVal endpointAddress As String, ByVal source As Domain.SourceType) As AConnector

    If (_configurationName <> configurationName) Or (_address <> endpointAddress) Then
      _connector = Nothing
    End If
    If _connector IsNot Nothing Then Return _connector

    'Connection to a published service.
    If source = Domain.SourceType.AlternateService Then
      _connector = New AlternateServiceWebBasedConnector(configurationName, endpointAddress)
    ElseIf source = Domain.SourceType.Service Then
      _connector = New StandardServiceWebBasedConnector(configurationName, endpointAddress)
    ElseIf source = Domain.SourceType.LegacyAlternateService Then
      _connector = New LegacyAlternateServiceWebBasedConnector(configurationName, endpointAddress)
    ElseIf source = Domain.SourceType.LegacyService Then
      _connector = New LegacyStandardServiceWebBasedConnector(configurationName, endpointAddress)

    End If

    If _connector Is Nothing Then
      _connector = New ConfiguredConnector(configurationName, endpointAddress)
    End If
    _connector.Connect()
    _configurationName = configurationName
    _address = endpointAddress

    Return _connector

  End Function

End Class

#End Region
