Option Strict On
Option Explicit On


Namespace WebService
    
    ''' <summary>
    ''' Every operation takes username and password as plain string parameters in the message body,
    ''' not as WCF client credentials. They are covered only by whatever protection the binding
    ''' gives the body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="eRecordingAlternateDevService.IERecordingAlternate")>  _
    Public Interface IERecordingAlternate
        
        ''' <summary>
        ''' PRIA_Package, username and password are element names in the message. Renaming a
        ''' parameter changes what the service receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Must keep the same Action and ReplyAction as SubmitPackage so that WCF pairs them as one
        ''' operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' GetStatus and each later operation is dispatched by its Action string, not by the method
        ''' name, so Action must match the name the service expects. ReplyAction must match the
        ''' reply the service sends, or WCF will not pair the response with this call. The result is
        ''' a single plain string, and the contract says nothing about its inner format.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetStatus", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' The Task-based twin carries the same Action and ReplyAction as GetStatus, so both are
        ''' one operation on the wire. The Task completes with the same string the synchronous call
        ''' would return.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetStatus", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' RetrieveRecordedPackage has the same parameters and return type as GetStatus and
        ''' RetrieveRejectedPackage, and only the Action tells them apart. If an attribute is copied
        ''' with the wrong Action, it still compiles but calls a different operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' The async version must mirror the Action of RetrieveRecordedPackage exactly, for the
        ''' same reason as the GetStatus pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' RetrieveRejectedPackage takes the same packageId, username and password elements as the
        ''' recorded variant, so the service tells the two requests apart only by Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' The async version keeps the RetrieveRejectedPackage Action and ReplyAction so WCF treats
        ''' both methods as one operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Credentials are required here even to list document types, unlike IERecording.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' The async version has the same two credential parameters as GetDocumentTypes and shares
        ''' its Action, so both send the same request message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' GetDocumentTypesWithFees takes the same username and password as GetDocumentTypes but is
        ''' its own operation with its own Action, so the two can return different string content.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' The async version shares its Action and ReplyAction with GetDocumentTypesWithFees, so
        ''' changing one attribute without the other breaks the pairing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
    End Interface

End Namespace
