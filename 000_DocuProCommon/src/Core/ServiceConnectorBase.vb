Namespace DocuProCommon.Core
    ''' <summary>
    ''' The base of the service connectors: the endpoint configuration name and address a connector
    ''' opens its client with, and whether they were given (otherwise the client's default endpoint
    ''' configuration is used).
    ''' </summary>
    Public MustInherit Class ServiceConnectorBase

#Region " Protected Variables "

        Protected ConfigurationName As String = String.Empty
        Protected EndpointAddress As String = String.Empty

#End Region

#Region " Constructor "

        Protected Sub New()
        End Sub

        ''' <summary>
        ''' If either value is null or empty, the connector stays on the default client
        ''' configuration and both fields keep their empty defaults.
        ''' </summary>
        Protected Sub New(configName As String, endpointAddress As String)
            If String.IsNullOrEmpty(configName) OrElse String.IsNullOrEmpty(endpointAddress) Then Return

            _isManuallyConfigured = True
            ConfigurationName = configName
            Me.EndpointAddress = endpointAddress
        End Sub

#End Region

#Region " Properties "

        Private ReadOnly _isManuallyConfigured As Boolean

        Protected ReadOnly Property IsManuallyConfigured As Boolean
            Get
                Return _isManuallyConfigured
            End Get
        End Property

#End Region

    End Class
End Namespace
