Option Strict On
Option Explicit On



''' <summary>
''' WCF client proxy for the web document service. Each operation appears twice: one overload takes
''' and returns the message-contract request and response objects, and the other takes plain
''' arguments, packs them into a request Body and returns only the result string from the response
''' Body. Construction only chooses the endpoint, and ClientBase supplies the channel.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute()>  _
Public Class DocumentAPIWebClient
    Inherits System.ServiceModel.ClientBase(Of DocumentAPIPortal.IDocumentAPIWebClient)
    Implements DocumentAPIPortal.IDocumentAPIWebClient
    
    ''' <summary>
    ''' Takes binding and address from the endpoint configured for the IDocumentAPIWebClient
    ''' contract in the application configuration.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Selects a named client endpoint element, and both binding and address come from that entry.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Keeps the binding of the named endpoint but replaces its configured address with the given
    ''' string.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Same as the string overload, but takes an EndpointAddress object instead of a plain string.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration entry, because binding and address are both supplied in code.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
''' <summary>
''' Message-contract form: it hands the request straight to the channel, so faults and communication
''' errors reach the caller unchanged.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Function GetDocuments(ByVal request As DocumentAPIPortal.GetDocumentsRequest) As DocumentAPIPortal.GetDocumentsResponse Implements DocumentAPIPortal.IDocumentAPIWebClient.GetDocuments
        Return MyBase.Channel.GetDocuments(request)
    End Function
    
    ''' <summary>
    ''' Wraps the search XML and credentials in a new Body and sends it. For example,
    ''' GetDocuments(xml, "u", "p") sends Body {xmlSearchRequest=xml, username="u", password="p"}
    ''' and returns Body.GetDocumentsResult.
    ''' </summary>
    Public Function GetDocuments(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String) As String
        Dim inValue As DocumentAPIPortal.GetDocumentsRequest = New DocumentAPIPortal.GetDocumentsRequest()
        inValue.Body = New DocumentAPIPortal.GetDocumentsRequestBody()
        inValue.Body.xmlSearchRequest = xmlSearchRequest
        inValue.Body.username = username
        inValue.Body.password = password
        ' Calling through the interface reaches the message-contract overload above, which owns
        ' the actual channel call.
        Dim retVal As DocumentAPIPortal.GetDocumentsResponse = CType(Me,DocumentAPIPortal.IDocumentAPIWebClient).GetDocuments(inValue)
        Return retVal.Body.GetDocumentsResult
    End Function
    
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Function GetDocument(ByVal request As DocumentAPIPortal.GetDocumentRequest) As DocumentAPIPortal.GetDocumentResponse Implements DocumentAPIPortal.IDocumentAPIWebClient.GetDocument
        Return MyBase.Channel.GetDocument(request)
    End Function
    
    ''' <summary>
    ''' Same packing as GetDocuments, with the integer internalId and the returnImage flag added to
    ''' the Body.
    ''' </summary>
    Public Function GetDocument(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean) As String
        Dim inValue As DocumentAPIPortal.GetDocumentRequest = New DocumentAPIPortal.GetDocumentRequest()
        inValue.Body = New DocumentAPIPortal.GetDocumentRequestBody()
        inValue.Body.internalId = internalId
        inValue.Body.username = username
        inValue.Body.password = password
        inValue.Body.returnImage = returnImage
        Dim retVal As DocumentAPIPortal.GetDocumentResponse = CType(Me,DocumentAPIPortal.IDocumentAPIWebClient).GetDocument(inValue)
        Return retVal.Body.GetDocumentResult
    End Function
    
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Function GetDocumentsByExternalId(ByVal request As DocumentAPIPortal.GetDocumentsByExternalIdRequest) As DocumentAPIPortal.GetDocumentsByExternalIdResponse Implements DocumentAPIPortal.IDocumentAPIWebClient.GetDocumentsByExternalId
        Return MyBase.Channel.GetDocumentsByExternalId(request)
    End Function
    
    ''' <summary>
    ''' Same pattern again, but here the id is a string and the flag is the plural returnImages,
    ''' matching the Body field names that are serialized.
    ''' </summary>
    Public Function GetDocumentsByExternalId(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean) As String
        Dim inValue As DocumentAPIPortal.GetDocumentsByExternalIdRequest = New DocumentAPIPortal.GetDocumentsByExternalIdRequest()
        inValue.Body = New DocumentAPIPortal.GetDocumentsByExternalIdRequestBody()
        inValue.Body.externalId = externalId
        inValue.Body.username = username
        inValue.Body.password = password
        inValue.Body.returnImages = returnImages
        Dim retVal As DocumentAPIPortal.GetDocumentsByExternalIdResponse = CType(Me,DocumentAPIPortal.IDocumentAPIWebClient).GetDocumentsByExternalId(inValue)
        Return retVal.Body.GetDocumentsByExternalIdResult
    End Function
    
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Function GetDocumentAttachment(ByVal request As DocumentAPIPortal.GetDocumentAttachmentRequest) As DocumentAPIPortal.GetDocumentAttachmentResponse Implements DocumentAPIPortal.IDocumentAPIWebClient.GetDocumentAttachment
        Return MyBase.Channel.GetDocumentAttachment(request)
    End Function
    
    ''' <summary>
    ''' The only operation without an image flag: the Body carries just the id and the two
    ''' credentials.
    ''' </summary>
    Public Function GetDocumentAttachment(ByVal internalId As Integer, ByVal username As String, ByVal password As String) As String
        Dim inValue As DocumentAPIPortal.GetDocumentAttachmentRequest = New DocumentAPIPortal.GetDocumentAttachmentRequest()
        inValue.Body = New DocumentAPIPortal.GetDocumentAttachmentRequestBody()
        inValue.Body.internalId = internalId
        inValue.Body.username = username
        inValue.Body.password = password
        Dim retVal As DocumentAPIPortal.GetDocumentAttachmentResponse = CType(Me,DocumentAPIPortal.IDocumentAPIWebClient).GetDocumentAttachment(inValue)
        Return retVal.Body.GetDocumentAttachmentResult
    End Function
End Class
