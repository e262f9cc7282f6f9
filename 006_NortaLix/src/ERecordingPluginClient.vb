Imports System.ServiceModel
'''-------------------------------------------------------------------------------
''' <summary>
'''     A client for IERecordingPlugin.
''' </summary>
'''-------------------------------------------------------------------------------
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Class ERecordingPluginClient
  Inherits System.ServiceModel.ClientBase(Of NortaLix.IERecordingPlugin)
  Implements NortaLix.IERecordingPlugin

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingPluginClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New()
    MyBase.New()
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingPluginClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String)
    MyBase.New(endpointConfigurationName)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingPluginClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingPluginClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingPluginClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
    MyBase.New(binding, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the SubmitPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal userName As String, ByVal password As String) As String Implements NortaLix.IERecordingPlugin.SubmitPackage
    Return MyBase.Channel.SubmitPackage(PRIA_Package, userName, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetStatus operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.IERecordingPlugin.GetStatus
    Return MyBase.Channel.GetStatus(packageId, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the RetrieveRecordedPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.IERecordingPlugin.RetrieveRecordedPackage
    Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the RetrieveRejectedPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.IERecordingPlugin.RetrieveRejectedPackage
    Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetDocumentTypes operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String Implements NortaLix.IERecordingPlugin.GetDocumentTypes
    Return MyBase.Channel.GetDocumentTypes(username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetDocumentTypesWithFees operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String Implements NortaLix.IERecordingPlugin.GetDocumentTypesWithFees
    Return MyBase.Channel.GetDocumentTypesWithFees(username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the SendConnectionInfo operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub SendConnectionInfo(ByVal server As String, ByVal database As String, ByVal username As String, ByVal password As String) Implements NortaLix.IERecordingPlugin.SendConnectionInfo
    MyBase.Channel.SendConnectionInfo(server, database, username, password)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the CanConnect operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function CanConnect(ByVal username As String, ByVal password As String) As Boolean Implements NortaLix.IERecordingPlugin.CanConnect
    Return MyBase.Channel.CanConnect(username, password)
  End Function
End Class
