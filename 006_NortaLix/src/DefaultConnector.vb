''' <summary>Connector to the plugin of the default configuration.</summary>
Public Class DefaultConnector
  Inherits AConnector

End Class
