' Declares a duplex WCF contract for a notification service. Clients call RegisterClient and wait
' for its reply, while UnregisterClient and Notify are one-way sends. The service pushes
' notifications back through INotifierServiceCallback, so a client channel on this contract needs
' a callback object that implements it.
Option Strict On
Option Explicit On


Namespace NotificationServiceProxy
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="http://services.zenrator-inc.net", ConfigurationName:="NotificationServiceProxy.INotifierService", CallbackContract:=GetType(NotificationServiceProxy.INotifierServiceCallback))>  _
Public Interface INotifierService
    
    ''' <summary>
    ''' This is the only operation with a ReplyAction, so the caller waits for the service's reply
    ''' and sees any fault it returns.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://services.zenrator-inc.net/INotifierService/RegisterClient", ReplyAction:="http://services.zenrator-inc.net/INotifierService/RegisterClientResponse")>  _
    Sub RegisterClient(ByVal value As String)
    
    <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://services.zenrator-inc.net/INotifierService/UnregisterClient")>  _
    Sub UnregisterClient(ByVal value As String)
    
    <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://services.zenrator-inc.net/INotifierService/Notify")>  _
    Sub Notify(ByVal notification As String)
End Interface

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Interface INotifierServiceCallback
    
    ''' <summary>
    ''' One-way, so the service does not wait for the client to finish handling a notification.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://services.zenrator-inc.net/INotifierService/NotificationReceived")>  _
    Sub NotificationReceived(ByVal notification As String)
End Interface
End Namespace
