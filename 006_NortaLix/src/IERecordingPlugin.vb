' Declares the WCF contract that a client uses to submit a package, poll its status by id, fetch
' the recorded or rejected result, and list document types with or without fees, passing a
' username and password on every call. Each reply is a plain string, so parsing and error
' detection are left to the caller. Two further operations hand over server and database settings
' (SendConnectionInfo) and return a Boolean for a username and password pair (CanConnect).
Imports System.ServiceModel

''' <summary>
''' ConfigurationName must match the contract attribute of the client endpoint in configuration, and
''' Namespace becomes the XML namespace of every message body, so changing either breaks the pairing
''' with the service.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 ServiceContract([Namespace]:="http://services.recording.example", ConfigurationName:="IERecordingPlugin")> _
Public Interface IERecordingPlugin
     
#Region "Plugin"
    ''' <summary>
    ''' The Action header picks the operation on arrival, and parameter names become body element
    ''' names, so PRIA_Package, userName (capital N, unlike the username used elsewhere) and
    ''' password must keep this spelling.
    ''' </summary>
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/SubmitPackage", ReplyAction:="http://services.recording.example/IERecordingPlugin/SubmitPackageResponse")> _
    Function SubmitPackage(ByVal PRIA_Package As String, ByVal userName As String, ByVal password As String) As String
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/GetStatus", ReplyAction:="http://services.recording.example/IERecordingPlugin/GetStatusResponse")> _
    Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/RetrieveRecordedPackage", ReplyAction:="http://services.recording.example/IERecordingPlugin/RetrieveRecordedPackageResponse")> _
    Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/RetrieveRejectedPackage", ReplyAction:="http://services.recording.example/IERecordingPlugin/RetrieveRejectedPackageResponse")> _
    Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/GetDocumentTypes", ReplyAction:="http://services.recording.example/IERecordingPlugin/GetDocumentTypesResponse")> _
    Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/GetDocumentTypesWithFees", ReplyAction:="http://services.recording.example/IERecordingPlugin/GetDocumentTypesWithFeesResponse")> _
    Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
    ''' <summary>
    ''' Though a Sub, this is not one-way: IsOneWay stays false and a ReplyAction is set, so the
    ''' caller waits for the empty reply and receives any fault.
    ''' </summary>
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/SendConnectionInfo", ReplyAction:="http://services.recording.example/IERecordingPlugin/SendConnectionInfoResponse")> _
    Sub SendConnectionInfo(ByVal server As String, ByVal database As String, ByVal username As String, ByVal password As String)
    <OperationContract(Action:="http://services.recording.example/IERecordingPlugin/CanConnect", ReplyAction:="http://services.recording.example/IERecordingPlugin/CanConnectResponse")> _
    Function CanConnect(ByVal username As String, ByVal password As String) As Boolean
#End Region

End Interface
