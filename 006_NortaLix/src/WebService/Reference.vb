' Holds three ClientBase proxies and the credential-free contract that the first one uses.
' ERecordingClient speaks the IERecording contract declared at the end, whose calls carry only a
' package, a package number or nothing. ERecordingAlternateClient and
' ERecordingAlternateLegacyClient pass a username and password with every call to their own
' contracts. Each proxy method hands its arguments unchanged to the ClientBase channel and returns
' its string reply or Task, adding no checks, retries or translation, so null or empty arguments
' and service faults reach the caller just as WCF and the service produce them. A proxy holds one
' channel; after a fault it must be aborted and a new proxy created.
Option Strict On
Option Explicit On


Namespace WebService
    
    ''' <summary>
    ''' Gets channel creation, opening and closing from ClientBase and satisfies IERecording only by
    ''' forwarding; DebuggerStepThrough keeps the debugger out of these wrappers.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingClient
        Inherits System.ServiceModel.ClientBase(Of NortaLix.WebService.IERecording)
        Implements NortaLix.WebService.IERecording
        
        ''' <summary>
        ''' Picks the sole configuration endpoint whose contract is
        ''' eRecordingDevService.IERecording; with none or several such endpoints, construction
        ''' throws.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element, which is needed when several endpoints share this
        ''' contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the named endpoint's binding and behaviors but sends to the given address string,
        ''' which must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload but takes a ready EndpointAddress, which can carry identity
        ''' and headers besides the URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Reads no configuration: the binding and address alone define the channel, so config
        ''' entries do not affect this instance.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The first call opens the channel and later calls reuse it until the client is closed or
        ''' faults; a SOAP fault arrives as a FaultException, a transport failure as a
        ''' CommunicationException or TimeoutException.
        ''' </summary>
        Public Function SubmitPackage(ByVal priaPackage As String) As String Implements NortaLix.WebService.IERecording.SubmitPackage
            Return MyBase.Channel.SubmitPackage(priaPackage)
        End Function
        
        ''' <summary>
        ''' Maps to the same SubmitPackage operation; the Task completes with the reply string or
        ''' fails with the exceptions the blocking call would throw.
        ''' </summary>
        Public Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecording.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(priaPackage)
        End Function
        
        ''' <summary>
        ''' The element name in the request body comes from the interface's packageNumber parameter,
        ''' not from this method's parameter name.
        ''' </summary>
        Public Function GetStatus(ByVal packageNumber As String) As String Implements NortaLix.WebService.IERecording.GetStatus
            Return MyBase.Channel.GetStatus(packageNumber)
        End Function
        
        ''' <summary>
        ''' Both forms reach the single GetStatus operation; calling both sends two separate
        ''' requests.
        ''' </summary>
        Public Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecording.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageNumber)
        End Function
        
        ''' <summary>
        ''' Returns the service's reply string unchanged, so the caller must interpret whatever text
        ''' comes back.
        ''' </summary>
        Public Function RetrieveRecordedPackage(ByVal packageNumber As String) As String Implements NortaLix.WebService.IERecording.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecording.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageNumber)
        End Function
        
        Public Function RetrieveRejectedPackage(ByVal packageNumber As String) As String Implements NortaLix.WebService.IERecording.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecording.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageNumber)
        End Function
        
        ''' <summary>
        ''' Sends a request with no parameters; only the Action selects this operation over
        ''' GetDocumentTypesWithFees.
        ''' </summary>
        Public Function GetDocumentTypes() As String Implements NortaLix.WebService.IERecording.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes
        End Function
        
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecording.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync
        End Function
        
        Public Function GetDocumentTypesWithFees() As String Implements NortaLix.WebService.IERecording.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees
        End Function
        
        Public Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecording.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync
        End Function
    End Class
    
    ''' <summary>
    ''' Proxy for the credentialed IERecordingAlternate contract; apart from the contract type and
    ''' the extra username and password arguments, it mirrors ERecordingClient.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingAlternateClient
        Inherits System.ServiceModel.ClientBase(Of NortaLix.WebService.IERecordingAlternate)
        Implements NortaLix.WebService.IERecordingAlternate
        
        ''' <summary>
        ''' Uses the single configuration endpoint matching the IERecordingAlternate contract's
        ''' configuration name, and throws when there is none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Lets code build the binding in memory, for instance to choose a transport or timeouts,
        ''' without any configuration entry.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Credentials are ordinary message parameters, so they travel in the SOAP body next to the
        ''' package rather than as binding-level credentials.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternate.SubmitPackage
            Return MyBase.Channel.SubmitPackage(PRIA_Package, username, password)
        End Function
        
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternate.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package, username, password)
        End Function
        
        ''' <summary>
        ''' Every call repeats the credentials; the proxy keeps no login or session state between
        ''' calls.
        ''' </summary>
        Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternate.GetStatus
            Return MyBase.Channel.GetStatus(packageId, username, password)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternate.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' The id is sent as given; an empty or unknown id is not checked here and is left for the
        ''' service to answer.
        ''' </summary>
        Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternate.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternate.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternate.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternate.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' Takes only credentials, so the request body holds just the username and password
        ''' elements.
        ''' </summary>
        Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternate.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes(username, password)
        End Function
        
        Public Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternate.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync(username, password)
        End Function
        
        Public Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternate.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees(username, password)
        End Function
        
        ''' <summary>
        ''' Task form of GetDocumentTypesWithFees; awaiting it yields the same string the blocking
        ''' method returns.
        ''' </summary>
        Public Function GetDocumentTypesWithFeesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternate.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync(username, password)
        End Function
    End Class
    
    ''' <summary>
    ''' Proxy for IERecordingAlternateLegacy; its methods match ERecordingAlternateClient's one for
    ''' one, but its messages carry that contract's own Action URIs and configuration name, so each
    ''' class needs its own endpoint entry.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingAlternateLegacyClient
        Inherits System.ServiceModel.ClientBase(Of NortaLix.WebService.IERecordingAlternateLegacy)
        Implements NortaLix.WebService.IERecordingAlternateLegacy
        
        ''' <summary>
        ''' Resolves the endpoint whose contract is
        ''' LegacyAlternateERecordingDevService.IERecordingAlternate in configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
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
        ''' Forwards the three arguments in order; because all are strings, swapping username and
        ''' password would still compile and only fail at the service.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternateLegacy.SubmitPackage
            Return MyBase.Channel.SubmitPackage(PRIA_Package, username, password)
        End Function
        
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternateLegacy.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package, username, password)
        End Function
        
        ''' <summary>
        ''' A blocking call: the thread waits until the reply arrives or the binding's send timeout
        ''' expires.
        ''' </summary>
        Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternateLegacy.GetStatus
            Return MyBase.Channel.GetStatus(packageId, username, password)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternateLegacy.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternateLegacy.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternateLegacy.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' Same signature as RetrieveRecordedPackage; only the Action and the body wrapper name
        ''' tell the service which one was called.
        ''' </summary>
        Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternateLegacy.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternateLegacy.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId, username, password)
        End Function
        
        Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternateLegacy.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes(username, password)
        End Function
        
        Public Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternateLegacy.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync(username, password)
        End Function
        
        Public Function GetDocumentTypesWithFees(ByVal username As String, ByVal password As String) As String Implements NortaLix.WebService.IERecordingAlternateLegacy.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees(username, password)
        End Function
        
        ''' <summary>
        ''' Returns at once with a Task; aborting the client before it completes makes the pending
        ''' call fail with an exception.
        ''' </summary>
        Public Function GetDocumentTypesWithFeesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingAlternateLegacy.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync(username, password)
        End Function
    End Class
    
    ''' <summary>
    ''' No Namespace is given, so message bodies use WCF's default contract namespace, the same one
    ''' the Action URIs below are built on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="eRecordingDevService.IERecording")>  _
    Public Interface IERecording
        
        ''' <summary>
        ''' Each blocking operation is followed by a Task-returning twin with identical Action and
        ''' ReplyAction, and WCF pairs them by the Async suffix, so both send the same message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/SubmitPackage", ReplyAction:="http://tempuri.org/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal priaPackage As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/SubmitPackage", ReplyAction:="http://tempuri.org/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Calls the argument packageNumber, unlike the packageId of the other contracts; the name
        ''' appears in the message body, so it must match what the service reads.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetStatus", ReplyAction:="http://tempuri.org/IERecording/GetStatusResponse")>  _
        Function GetStatus(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetStatus", ReplyAction:="http://tempuri.org/IERecording/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Parameterless, as in the credential-free contract, so the request is identified only by
        ''' its Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFees() As String
        
        ''' <summary>
        ''' Completes with the same string GetDocumentTypesWithFees returns; callers choose the
        ''' form, while the service sees one operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetDocumentTypesWithFees", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesWithFeesResponse")>  _
        Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String)
    End Interface

End Namespace
