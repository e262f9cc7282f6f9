Imports System.ServiceModel
Namespace LegacyAlternateERecordingService

'''-------------------------------------------------------------------------------
''' <summary>
'''     A client for IERecordingAlternate.
''' </summary>
'''-------------------------------------------------------------------------------
<System.Diagnostics.DebuggerStepThrough(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
Public Class ERecordingAlternateClient
  Inherits System.ServiceModel.ClientBase(Of IERecordingAlternate)
  Implements IERecordingAlternate

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingAlternateClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New()
    MyBase.New()
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingAlternateClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String)
    MyBase.New(endpointConfigurationName)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingAlternateClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingAlternateClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As EndpointAddress)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingAlternateClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal binding As Channels.Binding, ByVal remoteAddress As EndpointAddress)
    MyBase.New(binding, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the SubmitPackage operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String _
      Implements IERecordingAlternate.SubmitPackage
    Return MyBase.Channel.SubmitPackage(PRIA_Package, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetStatus operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String _
      Implements IERecordingAlternate.GetStatus
    Return MyBase.Channel.GetStatus(packageId, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the RetrieveRecordedPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String,
                                          ByVal password As String) As String _
      Implements IERecordingAlternate.RetrieveRecordedPackage
    Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the RetrieveRejectedPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String,
                                          ByVal password As String) As String _
      Implements IERecordingAlternate.RetrieveRejectedPackage
    Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetDocumentTypes operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String _
      Implements IERecordingAlternate.GetDocumentTypes
    Return MyBase.Channel.GetDocumentTypes(username, password)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetDocumentTypesWithFees operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String _
      Implements IERecordingAlternate.GetDocumentTypesWithFees
    Return MyBase.Channel.GetDocumentTypesWithFees(username, password)
  End Function

End Class

End Namespace
