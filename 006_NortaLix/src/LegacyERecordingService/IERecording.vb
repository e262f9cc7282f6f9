' Declares the WCF contract for a form of the same six package operations with no credentials:
' submit a package, ask its status, retrieve it as recorded or rejected by package id, and list
' document types with or without fees. Nothing in any request identifies the caller; each reply
' comes back as a single string.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel

Namespace LegacyERecordingService
    
    ''' <summary>
    ''' The namespace equals that of the alternate contract, but the Action URIs carry the
    ''' IERecording segment, which keeps these operations apart from the alternate ones on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.recording.example", ConfigurationName:="LegacyERecordingService.IERecording")>  _
    Public Interface IERecording
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecording/SubmitPackage", ReplyAction:="https://services.recording.example/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecording/GetStatus", ReplyAction:="https://services.recording.example/IERecording/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.recording.example/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.recording.example/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String) As String
        
        ''' <summary>
        ''' With no parameters the request body is an empty wrapper element, so only the Action and
        ''' wrapper name distinguish it from GetDocumentTypesWithFees.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecording/GetDocumentTypes", ReplyAction:="https://services.recording.example/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recording.example/IERecording/GetDocumentTypesWithFees", ReplyAction:="https://services.recording.example/IERecording/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees() As String
    End Interface

End Namespace
