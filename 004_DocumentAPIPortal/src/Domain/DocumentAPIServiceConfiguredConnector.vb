Imports DocuProCommon.Core

Namespace Domain
    ''' <summary>
    ''' Adds no behaviour of its own; it only passes the configuration name and endpoint address to
    ''' the base constructor.
    ''' </summary>
    Public Class DocumentAPIServiceConfiguredConnector
        Inherits DocumentAPIServiceConnector

#Region " Public Methods "

        Public Sub New(configurationName As String, endpointAddress As String)
            MyBase.New(configurationName, endpointAddress)
        End Sub

#End Region

    End Class
End Namespace
