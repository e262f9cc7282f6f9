Imports DocuProCommon.Core

Namespace Domain
Public Class DocumentAPIServiceConnectionFactory

#Region " Private Variables "

    Private Shared _connector As DocumentAPIServiceConnector
    ReadOnly Shared Address As String = String.Empty
    ReadOnly Shared ConfigurationName As String = String.Empty

#End Region

#Region " Public Methods "
    Public Shared Function Connection(endpointName As String, endpointAddress As String) As DocumentAPIServiceConnector

        Dim _resetConnection As Boolean = (ConfigurationName <> endpointName) Or (Address <> endpointAddress)

        If _resetConnection Then _connector = Nothing

        If endpointAddress.Contains("http") Then

            _connector = New DocumentAPIServiceWebConnector(endpointName, endpointAddress)

        End If

        If _connector Is Nothing Then _connector = New DocumentAPIServiceConfiguredConnector(endpointName, endpointAddress)

        _connector.Connect()

        Return _connector

    End Function

#End Region

End Class
End Namespace
