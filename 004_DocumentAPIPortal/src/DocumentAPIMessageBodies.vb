''' <summary>
''' The message bodies of the Document API's GetDocuments, GetDocument and GetDocumentAttachment
''' operations, in the pattern of GetDocumentsByExternalIdRequestBody: Order fixes the element
''' sequence, and strings left as Nothing are dropped from the message.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
Public Class GetDocumentsRequestBody

    ''' <summary>
    ''' The search request is carried as one opaque string. This class neither reads nor builds its
    ''' contents, and at Order 0 it is written ahead of the credentials.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
    Public xmlSearchRequest As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
    Public username As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
    Public password As String

    ''' <summary>
    ''' The parameterless constructor leaves all three strings Nothing, so a body built with it and
    ''' never filled serializes with no child elements at all.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal xmlSearchRequest As String, ByVal username As String, ByVal password As String)
        MyBase.New
        Me.xmlSearchRequest = xmlSearchRequest
        Me.username = username
        Me.password = password
    End Sub
End Class


<System.Diagnostics.DebuggerStepThroughAttribute(),
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
Public Class GetDocumentRequestBody

    ''' <summary>
    ''' Unlike the strings, internalId has no EmitDefaultValue:=False, so it is always written. An
    ''' id of 0 goes into the message as 0 rather than being dropped.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
    Public internalId As Integer

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
    Public username As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
    Public password As String

    ''' <summary>
    ''' returnImage is also always written, so False is sent explicitly. Order 3 places it last,
    ''' after the credentials.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
    Public returnImage As Boolean

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' The parameters follow the element order (internalId, username, password, returnImage), so a
    ''' positional call lines up with the serialized sequence.
    ''' </summary>
    Public Sub New(ByVal internalId As Integer, ByVal username As String, ByVal password As String, ByVal returnImage As Boolean)
        MyBase.New
        Me.internalId = internalId
        Me.username = username
        Me.password = password
        Me.returnImage = returnImage
    End Sub
End Class


<System.Diagnostics.DebuggerStepThroughAttribute(),
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
Public Class GetDocumentResponseBody

    ''' <summary>
    ''' IsRequired is not set, so a response that lacks this element deserializes with
    ''' GetDocumentResult left Nothing. Treat Nothing as no result, not as an empty one.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
    Public GetDocumentResult As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal GetDocumentResult As String)
        MyBase.New
        Me.GetDocumentResult = GetDocumentResult
    End Sub
End Class


<System.Diagnostics.DebuggerStepThroughAttribute(),
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
Public Class GetDocumentAttachmentRequestBody

    ''' <summary>
    ''' This has the same id-plus-credentials shape as GetDocumentRequestBody without returnImage,
    ''' so the id is again always sent, 0 included.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
    Public internalId As Integer

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
    Public username As String

    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
    Public password As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal internalId As Integer, ByVal username As String, ByVal password As String)
        MyBase.New
        Me.internalId = internalId
        Me.username = username
        Me.password = password
    End Sub
End Class


<System.Diagnostics.DebuggerStepThroughAttribute(),
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
Public Class GetDocumentAttachmentResponseBody

    ''' <summary>
    ''' As with GetDocumentResult, a response without this element leaves the field Nothing.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
    Public GetDocumentAttachmentResult As String

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal GetDocumentAttachmentResult As String)
        MyBase.New
        Me.GetDocumentAttachmentResult = GetDocumentAttachmentResult
    End Sub
End Class
