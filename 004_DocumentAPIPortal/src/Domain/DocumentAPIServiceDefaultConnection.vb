Imports DocuProCommon.Core

Namespace Domain
''' <summary>
''' Builds the connector through the parameterless base constructor, giving it no configuration name
''' or endpoint address.
''' </summary>
Public Class DocumentAPIServiceDefaultConnection
    Inherits DocumentAPIServiceConnector

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
End Namespace
