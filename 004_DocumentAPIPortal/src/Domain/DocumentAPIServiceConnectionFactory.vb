Imports DocuProCommon.Core

Namespace Domain
''' <summary>
''' Keeps one shared connector for the process. It rebuilds that connector whenever the endpoint
''' name or address differs from the last successful Connection call.
''' </summary>
Public Class DocumentAPIServiceConnectionFactory

#Region " Private Variables "

    Private Shared _connector As DocumentAPIServiceConnector
    Private Shared ReadOnly _connectorLock As New Object()
    Shared Address As String = String.Empty
    Shared ConfigurationName As String = String.Empty

#End Region

#Region " Public Methods "
    Public Shared Function Connection(endpointName As String, endpointAddress As String) As DocumentAPIServiceConnector

        Dim _resetConnection As Boolean = (ConfigurationName <> endpointName) Or (Address <> endpointAddress)

        SyncLock _connectorLock
        If _resetConnection Then _connector = Nothing
        If _connector IsNot Nothing Then Return _connector

        If endpointAddress.Contains("http") Then

            _connector = New DocumentAPIServiceWebConnector(endpointName, endpointAddress)

        End If

        If _connector Is Nothing Then _connector = New DocumentAPIServiceConfiguredConnector(endpointName, endpointAddress)

        _connector.Connect()
        ' These are recorded only after Connect succeeds, so a failed Connect forces a rebuild on
        ' the next call with the same arguments.
        ConfigurationName = endpointName
        Address = endpointAddress

        Return _connector
        End SyncLock

    End Function

#End Region

End Class
End Namespace
