' Stand-in for the county's or vendor's e-recording web service: the service side of the five contracts
' NortaLix.ConnectionFactory selects (wire names, namespaces and actions as its clients send them).
Imports System.ServiceModel

''' <summary>The plugin contract (SourceType Plugin).</summary>
<ServiceContract([Namespace]:="http://services.recording.example")>
Public Interface IERecordingPlugin
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/SubmitPackage", ReplyAction:="http://services.recording.example/IERecordingPlugin/SubmitPackageResponse")>
  Function SubmitPackage(ByVal PRIA_Package As String, ByVal userName As String, ByVal password As String) As String
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/GetStatus", ReplyAction:="http://services.recording.example/IERecordingPlugin/GetStatusResponse")>
  Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/RetrieveRecordedPackage", ReplyAction:="http://services.recording.example/IERecordingPlugin/RetrieveRecordedPackageResponse")>
  Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/RetrieveRejectedPackage", ReplyAction:="http://services.recording.example/IERecordingPlugin/RetrieveRejectedPackageResponse")>
  Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/GetDocumentTypes", ReplyAction:="http://services.recording.example/IERecordingPlugin/GetDocumentTypesResponse")>
  Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/GetDocumentTypesWithFees", ReplyAction:="http://services.recording.example/IERecordingPlugin/GetDocumentTypesWithFeesResponse")>
  Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/CanConnect", ReplyAction:="http://services.recording.example/IERecordingPlugin/CanConnectResponse")>
  Function CanConnect(ByVal username As String, ByVal password As String) As Boolean
End Interface

''' <summary>The standard web contract (SourceType Service).</summary>
<ServiceContract()>
Public Interface IERecording
  <OperationContract(Action:="http://tempuri.org/IERecording/SubmitPackage", ReplyAction:="http://tempuri.org/IERecording/SubmitPackageResponse")>
  Function SubmitPackage(ByVal priaPackage As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecording/GetStatus", ReplyAction:="http://tempuri.org/IERecording/GetStatusResponse")>
  Function GetStatus(ByVal packageNumber As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecording/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRecordedPackageResponse")>
  Function RetrieveRecordedPackage(ByVal packageNumber As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecording/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRejectedPackageResponse")>
  Function RetrieveRejectedPackage(ByVal packageNumber As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecording/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesResponse")>
  Function GetDocumentTypes() As String
  <OperationContract(Action:="http://tempuri.org/IERecording/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesWithFeesResponse")>
  Function GetDocumentTypesWithFees() As String
End Interface

''' <summary>The alternate web contract (SourceType AlternateService).</summary>
<ServiceContract()>
Public Interface IERecordingAlternate
  <OperationContract(Action:="http://tempuri.org/IERecordingAlternate/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/SubmitPackageResponse")>
  Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecordingAlternate/GetStatus", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetStatusResponse")>
  Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackageResponse")>
  Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackageResponse")>
  Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesResponse")>
  Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>
  Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
End Interface

''' <summary>The legacy standard contract (SourceType LegacyService).</summary>
<ServiceContract(Name:="IERecording", [Namespace]:="https://services.recording.example")>
Public Interface ILegacyERecording
  <OperationContract(Action:="https://services.recording.example/IERecording/SubmitPackage", ReplyAction:="https://services.recording.example/IERecording/SubmitPackageResponse")>
  Function SubmitPackage(ByVal PRIA_Package As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecording/GetStatus", ReplyAction:="https://services.recording.example/IERecording/GetStatusResponse")>
  Function GetStatus(ByVal packageId As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.recording.example/IERecording/RetrieveRecordedPackageResponse")>
  Function RetrieveRecordedPackage(ByVal packageId As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.recording.example/IERecording/RetrieveRejectedPackageResponse")>
  Function RetrieveRejectedPackage(ByVal packageId As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecording/GetDocumentTypes", ReplyAction:="https://services.recording.example/IERecording/GetDocumentTypesResponse")>
  Function GetDocumentTypes() As String
  <OperationContract(Action:="https://services.recording.example/IERecording/GetDocumentTypesWithFees", ReplyAction:="https://services.recording.example/IERecording/GetDocumentTypesWithFeesResponse")>
  Function GetDocumentTypesWithFees() As String
End Interface

''' <summary>The legacy alternate contract (SourceType LegacyAlternateService).</summary>
<ServiceContract(Name:="IERecordingAlternate", [Namespace]:="https://services.recording.example")>
Public Interface ILegacyERecordingAlternate
  <OperationContract(Action:="https://services.recording.example/IERecordingAlternate/SubmitPackage", ReplyAction:="https://services.recording.example/IERecordingAlternate/SubmitPackageResponse")>
  Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecordingAlternate/GetStatus", ReplyAction:="https://services.recording.example/IERecordingAlternate/GetStatusResponse")>
  Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternate/RetrieveRecordedPackageResponse")>
  Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternate/RetrieveRejectedPackageResponse")>
  Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecordingAlternate/GetDocumentTypes", ReplyAction:="https://services.recording.example/IERecordingAlternate/GetDocumentTypesResponse")>
  Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
  <OperationContract(Action:="https://services.recording.example/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="https://services.recording.example/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>
  Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
End Interface
