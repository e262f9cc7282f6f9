' Stand-in contracts of the Document API service: the web contract IDocumentAPI (tempuri namespace, SOAP 1.1
' over HTTP) that 004's DocumentAPIWebClient calls, and the plugin contract IDocumentAPIPlugin that its
' DocumentAPIPluginClient calls. Operation and parameter names follow the clients' messages.
Imports System.ServiceModel

''' <summary>The Document API's web contract, as DocumentAPIWebClient's messages name it.</summary>
<ServiceContract(Name:="IDocumentAPI", [Namespace]:="http://tempuri.org/")>
Public Interface IDocumentAPI

  <OperationContract(Action:="http://tempuri.org/IDocumentAPI/GetDocuments", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentsResponse")>
  Function GetDocuments(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String) As String

  <OperationContract(Action:="http://tempuri.org/IDocumentAPI/GetDocument", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentResponse")>
  Function GetDocument(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean) As String

  <OperationContract(Action:="http://tempuri.org/IDocumentAPI/GetDocumentsByExternalId", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentsByExternalIdResponse")>
  Function GetDocumentsByExternalId(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean) As String

  <OperationContract(Action:="http://tempuri.org/IDocumentAPI/GetDocumentAttachment", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentAttachmentResponse")>
  Function GetDocumentAttachment(ByVal internalId As Integer, ByVal username As String, ByVal password As String) As String

End Interface

''' <summary>The Document API's plugin contract, as DocumentAPIPluginClient calls it.</summary>
<ServiceContract(Name:="IDocumentAPIPlugin", [Namespace]:="http://services.docvendor.example")>
Public Interface IDocumentAPIPlugin

  <OperationContract(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocuments", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentsResponse")>
  Function GetDocuments(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String) As String

  <OperationContract(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocument", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentResponse")>
  Function GetDocument(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean) As String

  <OperationContract(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentsByExternalId", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentsByExternalIdResponse")>
  Function GetDocumentsByExternalId(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean) As String

  <OperationContract(Action:="http://services.docvendor.example/IDocumentAPIPlugin/SetConnectionInfo", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/SetConnectionInfoResponse")>
  Sub SetConnectionInfo(ByVal server As String, ByVal database As String, ByVal username As String, ByVal password As String)

  <OperationContract(Action:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentAttachment", ReplyAction:="http://services.docvendor.example/IDocumentAPIPlugin/GetDocumentAttachmentResponse")>
  Function GetDocumentAttachment(ByVal internalId As Integer, ByVal username As String, ByVal password As String) As String

End Interface
