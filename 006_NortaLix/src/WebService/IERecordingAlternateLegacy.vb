' Declares a WCF contract with the six credentialed package operations, each in a blocking form
' and a Task-returning form. Every Async method carries the same Action and ReplyAction as its
' blocking twin, so WCF treats the pair as one operation and sends identical messages whichever
' form is called. ERecordingAlternateLegacyClient implements this interface and forwards each
' method to its channel, so the signatures here fix what that class can offer.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel
Imports System.Threading.Tasks

Namespace WebService
    
    ''' <summary>
    ''' This ConfigurationName differs from the one the other alternate contract uses, so this
    ''' interface needs its own endpoint entry in configuration; the https Namespace shapes the
    ''' message bodies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.recording.example", ConfigurationName:="LegacyAlternateERecordingDevService.IERecordingAlternate")>  _
    Public Interface IERecordingAlternateLegacy
        
        ''' <summary>
        ''' The Action URIs use the IERecordingAlternateLegacy segment, and only a service operation
        ''' declaring that exact Action will accept the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/SubmitPackage", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Shares SubmitPackage's Action and ReplyAction, so both forms send and expect the same
        ''' messages.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/SubmitPackage", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/GetStatus", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Like every Task form here, it returns before the reply; faults and transport errors
        ''' surface when the Task is awaited.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/GetStatus", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Parameter names become body element names, so packageId, username and password must keep
        ''' this spelling for the service to read them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRecordedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRecordedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRejectedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRejectedPackage", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypes", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypes", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Same parameters as GetDocumentTypes; the Action and the wrapper element named after the
        ''' operation are all that tell the two requests apart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypesWithFees", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Paired with GetDocumentTypesWithFees through the shared Action; awaiting the Task yields
        ''' the same string the blocking call returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypesWithFees", ReplyAction:="https://services.recording.example/IERecordingAlternateLegacy/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
    End Interface

End Namespace
