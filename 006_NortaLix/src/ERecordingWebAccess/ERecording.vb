' Defines three service contracts for the e-recording operations, each with a client class that
' forwards every call to the channel that ClientBase provides. The standard and basic contracts
' take only the package or its identifier, while the alternate contract adds a user name and
' password to every operation. Each operation has a synchronous form and a Task-returning form
' that share the same action, so both map to one service operation. A connector builds a client
' from an endpoint configuration name and address, opens it, calls operations and then closes it.
' The contracts themselves hold no state.
Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports System.CodeDom.Compiler
Imports System.Threading.Tasks

Namespace ERecordingWebAccess
    
    ''' <summary>
    ''' ConfigurationName is the contract name that endpoint entries in the application
    ''' configuration must use, and Namespace sets the XML namespace of the messages. Changing
    ''' either breaks the match with the configuration or with the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.erecording-vendor.example", ConfigurationName:="ERecordingWebAccess.IERecordingAlternate")>  _
    Public Interface IERecordingAlternate
        
        ''' <summary>
        ''' Action and ReplyAction are the SOAP action headers the service dispatches on. They must
        ''' match the service's values exactly, or the service will not route the message to this
        ''' operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/SubmitPackage", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' The Task form reuses the synchronous action strings, which is how WCF treats it as the
        ''' asynchronous version of the same operation rather than as a second one. The operation
        ''' name is the method name without Async.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/SubmitPackage", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' In the alternate contract, username and password are ordinary message parameters, so
        ''' they travel in the request body alongside packageId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/GetStatus", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/GetStatus", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Takes the same three arguments as RetrieveRecordedPackage and differs only in its action
        ''' and operation name. Swapping the action strings would therefore swap which operation the
        ''' service runs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Takes no package argument, only the two credential parameters, so the request identifies
        ''' the caller but no package.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypes", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Each call of an Async form sends its own request. Calling it several times without
        ''' awaiting starts several requests on the same channel.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypes", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Takes only credentials, like GetDocumentTypes. The reply comes back as one string rather
        ''' than a structured type, so any parsing is left to the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypesWithFees", ReplyAction:="https://services.erecording-vendor.example/IERecordingAlternate/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these forwarding methods. The class
    ''' inherits channel creation, opening, closing and aborting from ClientBase and adds only one
    ''' pass-through method per contract operation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingAlternateClient
        Inherits System.ServiceModel.ClientBase(Of IERecordingAlternate)
        Implements IERecordingAlternate
        
        ''' <summary>
        ''' Uses the configuration's endpoint for this contract. Construction fails when the
        ''' configuration holds no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes the named endpoint's binding and address from configuration as they stand.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' This is the overload the connectors use. The name selects the binding and settings from
        ''' configuration, and the string address replaces the address listed there.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Works like the string-address overload but takes an EndpointAddress, which can also
        ''' carry an identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client from a binding and an address given in code, with no configuration
        ''' lookup, so the contract's ConfigurationName plays no part.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' ClientBase creates Channel from the contract. If the client was not opened explicitly,
        ''' the first call opens it; on a faulted client the call throws.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String Implements IERecordingAlternate.SubmitPackage
            Return MyBase.Channel.SubmitPackage(PRIA_Package, username, password)
        End Function
        
        ''' <summary>
        ''' Returns the channel's Task without awaiting it, so faults and timeouts surface only when
        ''' the caller awaits the Task or reads its Result.
        ''' </summary>
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingAlternate.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package, username, password)
        End Function
        
        Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements IERecordingAlternate.GetStatus
            Return MyBase.Channel.GetStatus(packageId, username, password)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingAlternate.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' The returned string is passed through unchanged, and this client does no parsing or
        ''' validation of the package content.
        ''' </summary>
        Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements IERecordingAlternate.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingAlternate.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' The arguments keep the contract order: identifier, then username, then password. This is
        ''' also the element order in the request body.
        ''' </summary>
        Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements IERecordingAlternate.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingAlternate.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId, username, password)
        End Function
        
        Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String Implements IERecordingAlternate.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes(username, password)
        End Function
        
        Public Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingAlternate.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync(username, password)
        End Function
        
        Public Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String Implements IERecordingAlternate.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees(username, password)
        End Function
        
        ''' <summary>
        ''' The class adds no fields, so all of its state is the channel and lifetime that
        ''' ClientBase holds.
        ''' </summary>
        Public Function GetDocumentTypesWithFeesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingAlternate.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync(username, password)
        End Function
    End Class
    
    ''' <summary>
    ''' Carries the same five operations as the alternate contract but without the credential
    ''' parameters, under its own ConfigurationName and action paths in the same namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.erecording-vendor.example", ConfigurationName:="ERecordingWebAccess.IERecording")>  _
    Public Interface IERecording
        
        ''' <summary>
        ''' The parameter name PRIA_Package becomes the element name in the request body. Renaming
        ''' it changes the message the service receives, even though callers are unaffected.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/SubmitPackage", ReplyAction:="https://services.erecording-vendor.example/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String) As String
        
        ''' <summary>
        ''' Uses the same action strings as SubmitPackage above. A Task-based call still goes
        ''' through the same channel, and shares its fault state, as the synchronous one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/SubmitPackage", ReplyAction:="https://services.erecording-vendor.example/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' packageId is the only argument, so the caller's identity can only reach the service
        ''' through the binding, such as the credentials the connector sets on the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/GetStatus", ReplyAction:="https://services.erecording-vendor.example/IERecording/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/GetStatus", ReplyAction:="https://services.erecording-vendor.example/IERecording/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Returns the recorded package as a string for the given identifier; the service, not this
        ''' contract, decides what that string holds.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.erecording-vendor.example/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' An operation with no parameters still sends a request message, just with an empty
        ''' wrapper element.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/GetDocumentTypes", ReplyAction:="https://services.erecording-vendor.example/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/GetDocumentTypes", ReplyAction:="https://services.erecording-vendor.example/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/GetDocumentTypesWithFees", ReplyAction:="https://services.erecording-vendor.example/IERecording/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.erecording-vendor.example/IERecording/GetDocumentTypesWithFees", ReplyAction:="https://services.erecording-vendor.example/IERecording/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' Client for the standard contract, with the same constructor set and forwarding pattern as
    ''' the alternate client. StandardWebBasedConnector builds it with the configuration-name and
    ''' string-address overload.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingClient
        Inherits System.ServiceModel.ClientBase(Of IERecording)
        Implements IERecording
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes the endpoint address from configuration, unlike the two-argument overload the
        ''' connector uses.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Every call goes through the single channel this ClientBase instance owns. Calls from
        ''' several threads therefore share one channel and its fault state.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String) As String Implements IERecording.SubmitPackage
            Return MyBase.Channel.SubmitPackage(PRIA_Package)
        End Function
        
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String) As System.Threading.Tasks.Task(Of String) Implements IERecording.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package)
        End Function
        
        Public Function GetStatus(ByVal packageId As String) As String Implements IERecording.GetStatus
            Return MyBase.Channel.GetStatus(packageId)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements IERecording.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageId As String) As String Implements IERecording.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements IERecording.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId)
        End Function
        
        Public Function RetrieveRejectedPackage(ByVal packageId As String) As String Implements IERecording.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements IERecording.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId)
        End Function
        
        ''' <summary>
        ''' Omitting the parentheses still invokes the method, because VB allows leaving them out
        ''' when there are no arguments.
        ''' </summary>
        Public Function GetDocumentTypes() As String Implements IERecording.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes
        End Function
        
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements IERecording.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync
        End Function
        
        Public Function GetDocumentTypesWithFees() As String Implements IERecording.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees
        End Function
        
        ''' <summary>
        ''' Like the other Async forms, this starts the request and returns the pending Task.
        ''' </summary>
        Public Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String) Implements IERecording.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync
        End Function
    End Class
    
    ''' <summary>
    ''' Sets no Namespace, so its messages fall back to the WCF default namespace. Its action
    ''' strings carry that same default prefix instead of the one the other two contracts use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ERecordingWebAccess.IERecordingBasic")>  _
    Public Interface IERecordingBasic
        
        ''' <summary>
        ''' Spelled priaPackage rather than PRIA_Package as in the other contracts, and this
        ''' spelling is the body element name sent to the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingBasic/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal priaPackage As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingBasic/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The identifier parameter is named packageNumber here, while the connector passes its
        ''' packageId value straight into it; only the element name differs, not the value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/GetStatus", ReplyAction:="http://tempuri.org/IERecordingBasic/GetStatusResponse")>  _
        Function GetStatus(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/GetStatus", ReplyAction:="http://tempuri.org/IERecordingBasic/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingBasic/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingBasic/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Takes packageNumber like GetStatus. The basic contract uses that name throughout, where
        ''' the other two contracts use packageId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingBasic/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingBasic/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingBasic/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingBasic/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecordingBasic/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingBasic/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecordingBasic/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' Client for the basic contract, used by BasicWebBasedConnector. Close, Abort and
    ''' InnerChannel, which that connector calls, come from ClientBase.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingBasicClient
        Inherits System.ServiceModel.ClientBase(Of IERecordingBasic)
        Implements IERecordingBasic
        
        ''' <summary>
        ''' Parameterless construction depends on a single configuration endpoint for
        ''' IERecordingBasic, found through the ConfigurationName on the interface.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The base class turns remoteAddress into an EndpointAddress, so a malformed URI fails
        ''' here at construction rather than at the first call.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Transport and security come from the binding passed here instead of from configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Blocks the calling thread until the reply arrives or the binding's send timeout elapses;
        ''' a timeout throws TimeoutException to the caller.
        ''' </summary>
        Public Function SubmitPackage(ByVal priaPackage As String) As String Implements IERecordingBasic.SubmitPackage
            Return MyBase.Channel.SubmitPackage(priaPackage)
        End Function
        
        Public Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingBasic.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(priaPackage)
        End Function
        
        Public Function GetStatus(ByVal packageNumber As String) As String Implements IERecordingBasic.GetStatus
            Return MyBase.Channel.GetStatus(packageNumber)
        End Function
        
        Public Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingBasic.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageNumber As String) As String Implements IERecordingBasic.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingBasic.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageNumber)
        End Function
        
        ''' <summary>
        ''' packageNumber is not checked here, so whatever the connector passes, including an empty
        ''' string, goes into the request.
        ''' </summary>
        Public Function RetrieveRejectedPackage(ByVal packageNumber As String) As String Implements IERecordingBasic.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements IERecordingBasic.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageNumber)
        End Function
        
        Public Function GetDocumentTypes() As String Implements IERecordingBasic.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes
        End Function
        
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements IERecordingBasic.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync
        End Function
        
        ''' <summary>
        ''' Differs from GetDocumentTypes only in its action and reply. Both take no input and
        ''' return a single string.
        ''' </summary>
        Public Function GetDocumentTypesWithFees() As String Implements IERecordingBasic.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees
        End Function
        
        Public Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String) Implements IERecordingBasic.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync
        End Function
    End Class
End Namespace
