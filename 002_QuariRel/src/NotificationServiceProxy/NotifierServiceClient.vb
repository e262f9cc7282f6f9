Imports System.ServiceModel
Namespace NotificationServiceProxy
''' <summary>
''' Provides a client side communicator for issuing commands to the server without requiring the client to maintain a connection open
''' at all times
''' </summary>
<System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")>
Public Class NotifierServiceClient
    Inherits DuplexClientBase(Of INotifierService)
    Implements INotifierService

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NotifierServiceClient" /> class.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext)
        ' Every constructor needs the callback InstanceContext, because DuplexClientBase uses it
        ' for server-to-client calls.
        MyBase.New(callbackInstance)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NotifierServiceClient" /> class.
    ''' </summary>
    ''' <param name="endpointConfigurationName">Name of the endpoint configuration.</param>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String)
        ' Binding and address both come from the named endpoint element in the configuration file.
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NotifierServiceClient" /> class.
    ''' </summary>
    ''' <param name="endpointConfigurationName">Name of the endpoint configuration.</param>
    ''' <param name="remoteAddress">The remote address.</param>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        ' Uses the named configured endpoint, with its address replaced by remoteAddress.
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NotifierServiceClient" /> class.
    ''' </summary>
    ''' <param name="endpointConfigurationName">Name of the endpoint configuration.</param>
    ''' <param name="remoteAddress">The remote address.</param>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As ServiceModel.EndpointAddress)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NotifierServiceClient" /> class.
    ''' </summary>
    ''' <param name="binding">The binding.</param>
    ''' <param name="remoteAddress">The remote address.</param>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal binding As ServiceModel.Channels.Binding, ByVal remoteAddress As ServiceModel.EndpointAddress)
        ' No configuration file is read; the binding and address are supplied in code.
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    Public Sub RegisterClient(ByVal value As String) Implements INotifierService.RegisterClient
        ' Calls go through the base class channel, which opens on first use if it is not already
        ' open.
        Channel.RegisterClient(value)
    End Sub

    Public Sub UnregisterClient(ByVal value As String) Implements INotifierService.UnregisterClient
        Channel.UnregisterClient(value)
    End Sub

    Public Sub Notify(ByVal notification As String) Implements INotifierService.Notify
        Channel.Notify(notification)
    End Sub
End Class

End Namespace
