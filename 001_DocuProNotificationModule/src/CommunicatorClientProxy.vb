Imports System.ServiceModel

''' <summary>
''' Duplex client of the notification server; notifications come back through the callback.
''' </summary>
Public Class CommunicatorClientProxy
    Inherits DuplexClientBase(Of ICommunicatorService)

    Public Sub New(ByVal callback As IClientCallback, ByVal address As EndpointAddress)
        MyBase.New(New InstanceContext(callback), ServiceBindings.TCPBindings, address)
    End Sub

    Public Sub Register(ByVal name As String)
        Channel.RegisterClient(name)
    End Sub

    Public Sub Unregister(ByVal name As String)
        Channel.UnregisterClient(name)
    End Sub

    ''' <summary>
    ''' Aborts the session: under Mono 6.8 closing a net.tcp duplex session waits out its timeout.
    ''' </summary>
    Public Shadows Sub Close()
        Abort()
    End Sub

End Class
