Option Strict On
Option Explicit On



''' <summary>
''' Message-contract form of the web service: each operation takes one request wrapper and returns
''' one response wrapper, which DocumentAPIWebClient fills and unwraps. No Namespace is set, so the
''' contract uses the WCF default namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
<System.ServiceModel.ServiceContractAttribute(ConfigurationName:="IDocumentAPIWebClient")>  _
Public Interface IDocumentAPIWebClient
    
    ''' <summary>
    ''' The Actions name IDocumentAPI rather than this interface, so they follow the service's
    ''' contract name. Renaming the interface leaves dispatch intact, but editing these strings
    ''' breaks it.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDocumentAPI/GetDocuments", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentsResponse")>  _
    Function GetDocuments(ByVal request As DocumentAPIPortal.GetDocumentsRequest) As DocumentAPIPortal.GetDocumentsResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDocumentAPI/GetDocument", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentResponse")>  _
    Function GetDocument(ByVal request As DocumentAPIPortal.GetDocumentRequest) As DocumentAPIPortal.GetDocumentResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDocumentAPI/GetDocumentsByExternalId", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentsByExternalIdResponse")>  _
    Function GetDocumentsByExternalId(ByVal request As DocumentAPIPortal.GetDocumentsByExternalIdRequest) As DocumentAPIPortal.GetDocumentsByExternalIdResponse
    
    ''' <summary>
    ''' There are only four operations; no counterpart of SetConnectionInfo exists here.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDocumentAPI/GetDocumentAttachment", ReplyAction:="http://tempuri.org/IDocumentAPI/GetDocumentAttachmentResponse")>  _
    Function GetDocumentAttachment(ByVal request As DocumentAPIPortal.GetDocumentAttachmentRequest) As DocumentAPIPortal.GetDocumentAttachmentResponse
End Interface
