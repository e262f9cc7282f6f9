' Turns local calls into calls on a remote document service, and describes how each request and
' reply body is laid out on the wire. DocumentAPIPluginClient relies on ClientBase for endpoint
' setup and channel creation. Each of its methods hands its arguments straight to the channel and
' returns whatever string the service sends back. The message contract classes each hold a single
' Body object carrying the data contract fields, so the XML is an element named after the
' operation with the fields in their declared Order. Credentials go out as plain arguments on
' every call, so the client keeps no login state of its own.
Imports System.ServiceModel

''' <summary>
''' The channel behind this client is shared by all its methods. Once that channel faults,
''' ClientBase will not reopen it, so a new client instance is needed after a communication failure.
''' Close or Abort the client when done so that its channel is released.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class DocumentAPIPluginClient
    Inherits System.ServiceModel.ClientBase(Of DocumentAPIPortal.IDocumentAPIPlugin)
    Implements DocumentAPIPortal.IDocumentAPIPlugin
    
    ''' <summary>
    ''' Takes binding and address from the application configuration, which must define a client
    ''' endpoint for this contract or construction fails.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Picks one named endpoint entry from configuration, which is needed when several endpoints
    ''' for the same contract are configured.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Keeps the binding and behaviors of the named entry but sends to the given address string
    ''' instead of the configured one.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Same as the string overload, but an EndpointAddress object can also carry identity and
    ''' headers along with the URI.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration file at all: the caller builds the binding and address in code.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' The search criteria go out as one XML string, and the reply is likewise a single string of
    ''' plugin specific XML rather than typed objects. Any parsing is left to the caller. Service
    ''' faults and transport errors surface as exceptions thrown from the channel call, not as
    ''' special return values.
    ''' </summary>
    Public Function GetDocuments(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String) As String Implements DocumentAPIPortal.IDocumentAPIPlugin.GetDocuments
        Return MyBase.Channel.GetDocuments(xmlSearchRequest, username, password)
    End Function
    
    ''' <summary>
    ''' Looks a document up by its numeric internalId. Passing True for returnImage asks the service
    ''' to include the image in the returned XML.
    ''' </summary>
    Public Function GetDocument(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean) As String Implements DocumentAPIPortal.IDocumentAPIPlugin.GetDocument
        Return MyBase.Channel.GetDocument(internalId, username, password, returnImage)
    End Function
    
    ''' <summary>
    ''' An external ID may match several documents, hence the plural. returnImages applies to every
    ''' document in the reply.
    ''' </summary>
    Public Function GetDocumentsByExternalId(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean) As String Implements DocumentAPIPortal.IDocumentAPIPlugin.GetDocumentsByExternalId
        Return MyBase.Channel.GetDocumentsByExternalId(externalId, username, password, returnImages)
    End Function
    
    ''' <summary>
    ''' Has no return value, so the caller learns nothing back except through an exception. The
    ''' server, database and credentials are sent as given on each call.
    ''' </summary>
    Public Sub SetConnectionInfo(ByVal server As String, ByVal database As String, ByVal username As String, ByVal password As String) Implements DocumentAPIPortal.IDocumentAPIPlugin.SetConnectionInfo
        MyBase.Channel.SetConnectionInfo(server, database, username, password)
    End Sub
    
    ''' <summary>
    ''' Uses the same internalId as GetDocument, but there is no image flag here.
    ''' </summary>
    Public Function GetDocumentAttachment(ByVal internalId As Integer, ByVal username As String, ByVal password As String) As String Implements DocumentAPIPortal.IDocumentAPIPlugin.GetDocumentAttachment
        Return MyBase.Channel.GetDocumentAttachment(internalId, username, password)
    End Function
End Class


''' <summary>
''' With IsWrapped set to False there is no extra wrapper element. The Body member, named
''' GetDocuments, becomes the operation element itself.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentsRequest
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocuments", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentsRequestBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentsRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' The reply counterpart to GetDocumentsRequest, with Body read from a GetDocumentsResponse
''' element.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentsResponse
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocumentsResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentsResponseBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentsResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' Carries the search result string as the only field of the reply body.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class GetDocumentsResponseBody
    
    '''<summary>
    '''GetDocumentsResult plugin specific xml data for documents found matching
    '''criteria in search request.</summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public GetDocumentsResult As String
    
    ''' <summary>
    ''' Leaves GetDocumentsResult as Nothing until the serializer or the other constructor fills it.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal GetDocumentsResult As String)
        MyBase.New
        Me.GetDocumentsResult = GetDocumentsResult
    End Sub
End Class


''' <summary>
''' Unwrapped request message for a single document; the Body element is named GetDocument.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentRequest
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocument", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentRequestBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' Reply message for a single document, read from a GetDocumentResponse element.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentResponse
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocumentResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentResponseBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' Unwrapped request message for the external ID lookup; its Body is the data contract declared
''' just below.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentsByExternalIdRequest
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocumentsByExternalId", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentsByExternalIdRequestBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentsByExternalIdRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' The Order values fix the XML sequence as externalId, username, password, returnImages,
''' regardless of field names. Reordering those numbers changes the message layout the service
''' expects.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class GetDocumentsByExternalIdRequestBody
    
    '''<summary>
    '''externalId External ID of documents to retrieve.</summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public externalId As String
    
    '''<summary>
    '''username User account to run search.</summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
    Public username As String
    
    '''<summary>
    '''password User password to be used with passed in username.</summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
    Public password As String
    
    '''<summary>
    '''returnImages Flag indicating whether to base64 encode document image in the
    '''returned XML data.</summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
    Public returnImages As Boolean
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The arguments follow the same order as the Order values, so positional calls line up with
    ''' the wire layout.
    ''' </summary>
    Public Sub New(ByVal externalId As String, ByVal username As String, ByVal password As String, ByVal returnImages As Boolean)
        MyBase.New
        Me.externalId = externalId
        Me.username = username
        Me.password = password
        Me.returnImages = returnImages
    End Sub
End Class


''' <summary>
''' Reply message for the external ID lookup, read from a GetDocumentsByExternalIdResponse element.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentsByExternalIdResponse
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocumentsByExternalIdResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentsByExternalIdResponseBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentsByExternalIdResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' Holds the XML for every document matched by the external ID in one string.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
Public Class GetDocumentsByExternalIdResponseBody
    
    '''<summary>
    '''GetDocumentsByExternalIdResult plugin specific xml data for documents found
    '''matching criteria in search request.</summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
    Public GetDocumentsByExternalIdResult As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal GetDocumentsByExternalIdResult As String)
        MyBase.New
        Me.GetDocumentsByExternalIdResult = GetDocumentsByExternalIdResult
    End Sub
End Class


''' <summary>
''' Unwrapped request message for fetching an attachment; the Body element is named
''' GetDocumentAttachment.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentAttachmentRequest
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocumentAttachment", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentAttachmentRequestBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentAttachmentRequestBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class


''' <summary>
''' Reply message for the attachment call, read from a GetDocumentAttachmentResponse element; the
''' Body type decides how the result is laid out.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class GetDocumentAttachmentResponse
    
    '''<summary>
    '''The body of the message.
    '''</summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetDocumentAttachmentResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
    Public Body As DocumentAPIPortal.GetDocumentAttachmentResponseBody
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal Body As DocumentAPIPortal.GetDocumentAttachmentResponseBody)
        MyBase.New
        Me.Body = Body
    End Sub
End Class
