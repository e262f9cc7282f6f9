''' <summary>Connector to a plugin configured by name and address.</summary>
Public Class ConfiguredConnector
  Inherits AConnector

  ''' <summary>Creates an instance of type ConfiguredConnector.</summary>
  ''' <param name="configurationName">Name (as it appears in the configuration file) of the endpoint.</param>
  ''' <param name="endpointAddress">Location of the underlying plugin.</param>
  Public Sub New(ByVal configurationName As String, ByVal endpointAddress As String)
    MyBase.New(configurationName, endpointAddress)
  End Sub

End Class
