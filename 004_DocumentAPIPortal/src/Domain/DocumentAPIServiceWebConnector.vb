Imports DocuProCommon.Core

Namespace Domain
''' <summary>
''' Connector for HTTP addresses: it uses DocumentAPIWebClient instead of the plugin client,
''' overriding Connect, Disconnect and every operation, so none of them touches the inherited
''' DocuProServer.
''' </summary>
Public Class DocumentAPIServiceWebConnector
    Inherits DocumentAPIServiceConnector

#Region " Private Variables "

    Private _documentWebAPIService As DocumentAPIWebClient

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Implicitly calls the parameterless base constructor, then sets the name and address that
    ''' Connect later reads.
    ''' </summary>
    Public Sub New(configurationName As String, endpointAddress As String)
        Me.ConfigurationName = configurationName
        Me.EndpointAddress = endpointAddress
    End Sub

    ''' <summary>
    ''' Creates a fresh client on each call and opens it explicitly, so a bad address or binding
    ''' fails here rather than on the first operation. Its credentials are the calling thread's
    ''' validator values.
    ''' </summary>
    Public Overrides Sub Connect()

        _documentWebAPIService = New DocumentAPIWebClient(ConfigurationName, EndpointAddress)

        _documentWebAPIService.ClientCredentials.UserName.UserName = DocumentWebAPIAuthenticationValidator.UserName
        _documentWebAPIService.ClientCredentials.UserName.Password = DocumentWebAPIAuthenticationValidator.Password

        _documentWebAPIService.Open()

    End Sub

    Public Overrides Sub Disconnect()

        ' Returns quietly when Connect was never called.
        If _documentWebAPIService Is Nothing Then Return

        ' Any failure while closing aborts the client and rethrows, so the caller still sees the
        ' error.
        Try
            _documentWebAPIService.Close()

            Dim channel As System.ServiceModel.IClientChannel = _documentWebAPIService.InnerChannel

            channel.Close()
            channel.Dispose()
        Catch
            _documentWebAPIService.Abort()
            Throw
        End Try


    End Sub


    ''' <summary>
    ''' Each operation sends the current thread's credentials in the message, in addition to the
    ''' ClientCredentials set at Connect.
    ''' </summary>
    Public Overrides Function GetDocument(internalId As Integer, returnImage As Boolean) As String

        Return _documentWebAPIService.GetDocument(internalId, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password, returnImage)

    End Function

    Public Overrides Function GetDocumentAttachment(internalId As Integer) As String

        Return _documentWebAPIService.GetDocumentAttachment(internalId, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password)

    End Function


    Public Overrides Function GetDocumentsByExternalId(externalId As String, returnImages As Boolean) As String

        Return _documentWebAPIService.GetDocumentsByExternalId(externalId, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password, returnImages)

    End Function

    Public Overrides Function GetDocuments(xmlSearchRequest As String) As String

        Return _documentWebAPIService.GetDocuments(xmlSearchRequest, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password)

    End Function


#End Region

End Class
End Namespace
