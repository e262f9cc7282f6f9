Imports System.ServiceModel

''' <summary>
''' Hosted by each client: the server pushes notifications to it.
''' </summary>
<ServiceContract>
Public Interface INotifierService
    <OperationContract(IsOneWay:=True)>
    Sub Notify(ByVal notification As String)
End Interface

''' <summary>
''' The notification server: keeps the addresses of the clients' <see cref="INotifierService"/> hosts and
''' pushes each notification to them.
''' </summary>
<ServiceContract>
Public Interface INotifierServer
    <OperationContract>
    Sub RegisterClient(ByVal address As String)

    <OperationContract>
    Sub UnregisterClient(ByVal address As String)

    <OperationContract(IsOneWay:=True)>
    Sub Notify(ByVal notification As String)
End Interface

''' <summary>
''' The duplex side of the notification server, on the wire the same as QuariRel's generated proxy.
''' </summary>
<ServiceContract(Name:="INotifierService", Namespace:="http://services.zenrator-inc.net", CallbackContract:=GetType(IClientCallback))>
Public Interface ICommunicatorService
    <OperationContract>
    Sub RegisterClient(ByVal value As String)

    <OperationContract(IsOneWay:=True)>
    Sub UnregisterClient(ByVal value As String)
End Interface

''' <summary>
''' The callback a duplex client receives notifications through.
''' </summary>
Public Interface IClientCallback
    <OperationContract(IsOneWay:=True)>
    Sub NotificationReceived(ByVal notification As String)
End Interface
