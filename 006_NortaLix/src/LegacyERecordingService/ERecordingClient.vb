Imports System.ServiceModel
Namespace LegacyERecordingService
'''-------------------------------------------------------------------------------
''' <summary>
'''     A client for IERecording.
''' </summary>
'''-------------------------------------------------------------------------------
<System.Diagnostics.DebuggerStepThrough(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
Public Class ERecordingClient
  Inherits System.ServiceModel.ClientBase(Of IERecording)
  Implements IERecording

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New()
    MyBase.New()
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String)
    MyBase.New(endpointConfigurationName)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingClient" /> class.
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As EndpointAddress)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Initializes a new instance of the <see cref="ERecordingClient" /> class.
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
  Public Function SubmitPackage(ByVal PRIA_Package As String) As String _
      Implements IERecording.SubmitPackage
    Return MyBase.Channel.SubmitPackage(PRIA_Package)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetStatus operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetStatus(ByVal packageId As String) As String _
      Implements IERecording.GetStatus
    Return MyBase.Channel.GetStatus(packageId)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the RetrieveRecordedPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function RetrieveRecordedPackage(ByVal packageId As String) As String _
      Implements IERecording.RetrieveRecordedPackage
    Return MyBase.Channel.RetrieveRecordedPackage(packageId)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the RetrieveRejectedPackage operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function RetrieveRejectedPackage(ByVal packageId As String) As String _
      Implements IERecording.RetrieveRejectedPackage
    Return MyBase.Channel.RetrieveRejectedPackage(packageId)
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetDocumentTypes operation of the service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetDocumentTypes() As String _
      Implements IERecording.GetDocumentTypes
    Return MyBase.Channel.GetDocumentTypes()
  End Function

  '''-------------------------------------------------------------------------------
  ''' <summary>
  '''     Implementation code to call the GetDocumentTypesWithFees operation of the
  '''     service
  ''' </summary>
  '''-------------------------------------------------------------------------------
  Public Function GetDocumentTypesWithFees() As String _
      Implements IERecording.GetDocumentTypesWithFees
    Return MyBase.Channel.GetDocumentTypesWithFees()
  End Function

End Class

End Namespace
