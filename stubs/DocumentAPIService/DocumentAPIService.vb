' Stand-in for the Document API service, a host of its own that the first commit lacks: it serves the web
' contract IDocumentAPI and the plugin contract IDocumentAPIPlugin, and answers each operation through the back
' end's own DocumentProcessor (GetDocumentsForAPISearch, with the caller's rights) on the database its
' connection string names, so the XML that comes back is computed from the data.
' Start it with New ServiceHost(New DocumentAPIService.DocumentAPIService(connectionString)).Open(); the endpoints
' come from the host's App.config (system.serviceModel/services, service DocumentAPIService.DocumentAPIService).
Imports System.ServiceModel
Imports DocuProCommon.Core.Extensions
Imports DocuProCommon.DocumentAPI.Document
Imports Processors

''' <summary>One service behind both contracts; every call runs a document search of the processor.</summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class DocumentAPIService
  Implements IDocumentAPI, IDocumentAPIPlugin

  Private ReadOnly _connectionString As String

  ''' <summary>Creates the service over the recording database of connectionString.</summary>
  Public Sub New(ByVal connectionString As String)
    _connectionString = connectionString
  End Sub

  ''' <summary>The documents the XML search request finds, without their images.</summary>
  Public Function GetDocuments(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String) As String Implements IDocumentAPI.GetDocuments, IDocumentAPIPlugin.GetDocuments
    Return _Search(xmlSearchRequest, False, username).ToXml()
  End Function

  ''' <summary>The document of that id, with its images when asked.</summary>
  Public Function GetDocument(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean) As String Implements IDocumentAPI.GetDocument, IDocumentAPIPlugin.GetDocument
    Return _Search(_FilterRequest("DOCID", internalId.ToString()), returnImage, username).ToXml()
  End Function

  ''' <summary>The documents whose number is the external id, with their images when asked.</summary>
  Public Function GetDocumentsByExternalId(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean) As String Implements IDocumentAPI.GetDocumentsByExternalId, IDocumentAPIPlugin.GetDocumentsByExternalId
    Return _Search(_FilterRequest("DOCNUMBER", externalId), returnImages, username).ToXml()
  End Function

  ''' <summary>The attachments (images) of the document of that id; Nothing when the caller finds no such document.</summary>
  Public Function GetDocumentAttachment(ByVal internalId As Integer, ByVal username As String, ByVal password As String) As String Implements IDocumentAPI.GetDocumentAttachment, IDocumentAPIPlugin.GetDocumentAttachment
    Dim document = _Search(_FilterRequest("DOCID", internalId.ToString()), True, username).Document.FirstOrDefault()
    If document Is Nothing Then Return Nothing
    Return document.attachments.ToXml()
  End Function

  ''' <summary>The service reads its database from its own connection string; the connection info is not used.</summary>
  Public Sub SetConnectionInfo(ByVal server As String, ByVal database As String, ByVal username As String, ByVal password As String) Implements IDocumentAPIPlugin.SetConnectionInfo
  End Sub

  Private Function _Search(ByVal xmlSearchRequest As String, ByVal includeImages As Boolean, ByVal username As String) As documentSet
    Return New DocumentProcessor(_connectionString).GetDocumentsForAPISearch(xmlSearchRequest, includeImages, username).DocumentSet
  End Function

  Private Shared Function _FilterRequest(ByVal filterName As String, ByVal value As String) As String
    Return New XElement("xmlSearchRequest", New XElement("query", New XElement("searchFilters", New XElement("Filter", New XAttribute("name", filterName), value)))).ToString()
  End Function

End Class
