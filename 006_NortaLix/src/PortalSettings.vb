Imports System.Configuration
#Region "Web Settings for the Configured Portal"
Public Class PortalSettings

  Private Shared _isPortal As Boolean

  Public Shared Function IsPortal() As Boolean
    ' The setting is read again on every call, so no value is cached between calls.
    Dim isPortalValue As String = ConfigurationManager.AppSettings("IsPortal")
    If Not String.IsNullOrEmpty(isPortalValue) Then
      ' TryParse accepts "true" or "false" in any case; any other text sets the field to False.
      Boolean.TryParse(isPortalValue.ToString, _isPortal)
      ' A missing or empty setting skips this return and yields False.
      Return _isPortal
    End If

  End Function

End Class
#End Region
