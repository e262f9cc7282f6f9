Option Strict On
Option Explicit On

Imports System.ServiceModel



''' <summary>
''' Service contract for the plugin endpoint. ConfigurationName must match the contract attribute of
''' a configured client endpoint, and Namespace plus every Action must match the service exactly for
''' calls to dispatch. Each operation carries the caller's username and password as ordinary message
''' parameters.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="http://services.docvendor.example", ConfigurationName:="IDocumentAPIPlugin")>  _
Public Interface IDocumentAPIPlugin
    
    ''' <summary>
    ''' The search criteria travel as one XML string, and the result comes back as one string.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocuments", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentsResponse")>  _
    Function GetDocuments(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocument", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentResponse")>  _
    Function GetDocument(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentsByExternalId", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentsByExternalIdResponse")>  _
    Function GetDocumentsByExternalId(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean) As String
    
    ''' <summary>
    ''' Sends server, database and credentials and returns nothing. Because it still declares a
    ''' ReplyAction, it is request-reply and the caller waits for the service to answer.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://services.docvendor.example/IDocumentAPIPlugin/SetConnectionInfo", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/SetConnectionInfoResponse")>  _
    Sub SetConnectionInfo(ByVal server As String, ByVal database As String, ByVal username As String, ByVal password As String)
    
    ''' <summary>
    ''' Unlike GetDocument and GetDocumentsByExternalId, it takes no image flag.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentAttachment", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentAttachmentResponse")>  _
    Function GetDocumentAttachment(ByVal internalId As Integer, ByVal username As String, ByVal password As String) As String
End Interface
