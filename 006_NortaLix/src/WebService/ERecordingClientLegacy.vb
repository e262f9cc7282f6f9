' Wraps the credential-free WCF contract in a ClientBase proxy, so callers invoke ordinary methods
' and each one forwards its arguments unchanged to the channel that ClientBase builds from
' configuration or from a supplied binding and address. Every operation comes in two forms: a
' blocking one returning the reply string, and one returning Task(Of String) that completes when
' the reply arrives. The proxy keeps one channel for its lifetime; once a call faults, the proxy
' enters the Faulted state and must be aborted and replaced rather than reused.
Option Strict On
Option Explicit On

Namespace WebService
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these one-line forwards instead of stopping
    ''' inside them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingClientLegacy
        Inherits System.ServiceModel.ClientBase(Of NortaLix.WebService.IERecordingLegacy)
        Implements NortaLix.WebService.IERecordingLegacy
        
        ''' <summary>
        ''' Uses the single configuration endpoint whose contract matches this contract's
        ''' ConfigurationName; having none or several such endpoints makes construction throw.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The string address replaces the configured address, while the named endpoint still
        ''' supplies binding and behaviors; the string must parse as an absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Bypasses the configuration file entirely, so the caller supplies every transport
        ''' setting.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function SubmitPackage(ByVal PRIA_Package As String) As String Implements NortaLix.WebService.IERecordingLegacy.SubmitPackage
            ' The channel opens on first use, so the first call also pays for connecting; service
            ' faults and transport errors surface here as exceptions.
            Return MyBase.Channel.SubmitPackage(PRIA_Package)
        End Function
        
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingLegacy.SubmitPackageAsync
            ' Returns once the request is under way; the reply or the fault arrives through the
            ' returned Task, which maps to the same SubmitPackage operation as the blocking form.
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package)
        End Function
        
        Public Function GetStatus(ByVal packageId As String) As String Implements NortaLix.WebService.IERecordingLegacy.GetStatus
            Return MyBase.Channel.GetStatus(packageId)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingLegacy.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageId As String) As String Implements NortaLix.WebService.IERecordingLegacy.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingLegacy.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId)
        End Function
        
        Public Function RetrieveRejectedPackage(ByVal packageId As String) As String Implements NortaLix.WebService.IERecordingLegacy.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingLegacy.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId)
        End Function
        
        Public Function GetDocumentTypes() As String Implements NortaLix.WebService.IERecordingLegacy.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes
        End Function
        
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingLegacy.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync
        End Function
        
        Public Function GetDocumentTypesWithFees() As String Implements NortaLix.WebService.IERecordingLegacy.GetDocumentTypesWithFees
            Return MyBase.Channel.GetDocumentTypesWithFees
        End Function
        
        Public Function GetDocumentTypesWithFeesAsync() As System.Threading.Tasks.Task(Of String) Implements NortaLix.WebService.IERecordingLegacy.GetDocumentTypesWithFeesAsync
            Return MyBase.Channel.GetDocumentTypesWithFeesAsync
        End Function
    End Class

End Namespace
