Namespace Domain
''' <summary>
''' Base connector that holds the plugin client. Every operation forwards the current thread's
''' validator credentials as arguments, and subclasses may replace the client and all operations, as
''' the web connector does.
''' </summary>
Public MustInherit Class DocumentAPIServiceConnector
    Inherits DocuProCommon.Core.ServiceConnectorBase

#Region " Protected Variables "

    Protected DocuProServer As DocumentAPIPluginClient

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(configName As String, endpointAddress As String)
        MyBase.New(configName, endpointAddress)
    End Sub
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Aborts any earlier client first, so repeated calls do not leave its channel open.
    ''' ClientCredentials receive the pair of the thread that calls Connect, and a cached connector
    ''' keeps that pair while later operations pass the calling thread's pair as arguments.
    ''' </summary>
    Public Overridable Sub Connect()

        If DocuProServer IsNot Nothing Then DocuProServer.Abort()
        DocuProServer = Nothing

        ' IsManuallyConfigured comes from ServiceConnectorBase; when it is false, the client is
        ' built from the default configured endpoint.
        If IsManuallyConfigured Then

            DocuProServer = New DocumentAPIPluginClient(ConfigurationName, EndpointAddress)

        Else

            DocuProServer = New DocumentAPIPluginClient

        End If

        DocuProServer.ClientCredentials.UserName.UserName = DocumentWebAPIAuthenticationValidator.UserName
        DocuProServer.ClientCredentials.UserName.Password = DocumentWebAPIAuthenticationValidator.Password

    End Sub

    Public Overridable Sub Disconnect()

        ' If Close throws, Abort tears the channel down and the original error is rethrown;
        ' Dispose runs in either case.
        Try
            DocuProServer.InnerChannel.Close()
        Catch
            DocuProServer.InnerChannel.Abort()
            Throw
        Finally
            DocuProServer.InnerChannel.Dispose()
        End Try

    End Sub

    Public Overridable Function GetDocument(internalId As Integer, returnImage As Boolean) As String

        Return DocuProServer.GetDocument(internalId, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password, returnImage)

    End Function

    Public Overridable Function GetDocumentAttachment(internalId As Integer) As String

        Return DocuProServer.GetDocumentAttachment(internalId, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password)

    End Function


    Public Overridable Function GetDocumentsByExternalId(externalId As String, returnImages As Boolean) As String

        Return DocuProServer.GetDocumentsByExternalId(externalId, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password, returnImages)

    End Function

    Public Overridable Function GetDocuments(xmlSearchRequest As String) As String

        Return DocuProServer.GetDocuments(xmlSearchRequest, DocumentWebAPIAuthenticationValidator.UserName, DocumentWebAPIAuthenticationValidator.Password)

    End Function

#End Region

End Class
End Namespace
