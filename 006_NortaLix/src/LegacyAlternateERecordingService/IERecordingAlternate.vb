' Describes, as a WCF contract, six operations that each take a username and password: submit a
' package, query its status by id, fetch it once recorded or rejected, and list document types
' with or without fees. Every argument and every result is a string, handed back to the caller
' exactly as the service replies. It matches the plugin contract without the two connection
' operations, but under an https namespace and its own Action URIs, so messages built for one do
' not match the other.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel

Namespace LegacyAlternateERecordingService
    
    ''' <summary>
    ''' ConfigurationName ties this contract to client endpoints in configuration, and Namespace
    ''' sets the XML namespace of each message body; both must agree with the service for calls to
    ''' be understood.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.recording.example", ConfigurationName:="LegacyAlternateERecordingService.IERecordingAlternate")>  _
    Public Interface IERecordingAlternate
        
        ''' <summary>
        ''' Only blocking forms are declared here, so each call holds the calling thread until the
        ''' reply or a fault arrives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternate/SubmitPackage", ReplyAction:="https://services.recording.example/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternate/GetStatus", ReplyAction:="https://services.recording.example/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternate/GetDocumentTypes", ReplyAction:="https://services.recording.example/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="https://services.recording.example/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
    End Interface

End Namespace
