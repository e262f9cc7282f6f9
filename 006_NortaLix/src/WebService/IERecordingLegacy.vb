' Declares the WCF service contract that a client proxy uses to reach a remote recording service.
' Through it a caller submits a package, checks a package's status, fetches the recorded or
' rejected result, and lists document types with or without fees. Every operation takes and
' returns plain strings, so any parsing or building of package content happens outside this
' contract. Each operation appears twice, as a blocking form and a Task-returning form; because
' both forms carry the same Action and ReplyAction, WCF treats them as one wire operation and
' callers may use either.
Namespace WebService
    
    ''' <summary>
    ''' WCF matches client endpoint configuration against ConfigurationName rather than the
    ''' interface name, so endpoint entries must name "LegacyERecordingService.IERecording".
    ''' Namespace sets the XML namespace of every message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://recording-services.example", ConfigurationName:="LegacyERecordingService.IERecording")>  _
    Public Interface IERecordingLegacy
        
        ''' <summary>
        ''' The package goes out as a single string element named after the parameter, so renaming
        ''' PRIA_Package changes the message the service receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/SubmitPackage", ReplyAction:="https://recording-services.example/IERecordingLegacy/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String) As String
        
        ''' <summary>
        ''' Keep this Action identical to the one on SubmitPackage; WCF pairs the two methods as one
        ''' operation only while the strings match.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/SubmitPackage", ReplyAction:="https://recording-services.example/IERecordingLegacy/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' packageId also names the request element, and the status comes back as an uninterpreted
        ''' string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/GetStatus", ReplyAction:="https://recording-services.example/IERecordingLegacy/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/GetStatus", ReplyAction:="https://recording-services.example/IERecordingLegacy/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/RetrieveRecordedPackage", ReplyAction:="https://recording-services.example/IERecordingLegacy/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/RetrieveRecordedPackage", ReplyAction:="https://recording-services.example/IERecordingLegacy/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Shares its parameter shape with RetrieveRecordedPackage but uses its own Action, so the
        ''' service routes it to a separate operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/RetrieveRejectedPackage", ReplyAction:="https://recording-services.example/IERecordingLegacy/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/RetrieveRejectedPackage", ReplyAction:="https://recording-services.example/IERecordingLegacy/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)

        ''' <summary>
        ''' There are no parameters, so the request carries only the action and an empty body.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/GetDocumentTypes", ReplyAction:="https://recording-services.example/IERecordingLegacy/GetDocumentTypesResponse")> _
        Function GetDocumentTypes() As String

        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/GetDocumentTypes", ReplyAction:="https://recording-services.example/IERecordingLegacy/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)

        ''' <summary>
        ''' Has a distinct Action from GetDocumentTypes, making it a separate server operation
        ''' rather than an overload.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/GetDocumentTypesWithFees", ReplyAction:="https://recording-services.example/IERecordingLegacy/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees() As String

        <System.ServiceModel.OperationContractAttribute(Action:="https://recording-services.example/IERecordingLegacy/GetDocumentTypesWithFees", ReplyAction:="https://recording-services.example/IERecordingLegacy/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String)
        
    End Interface
    
End Namespace
