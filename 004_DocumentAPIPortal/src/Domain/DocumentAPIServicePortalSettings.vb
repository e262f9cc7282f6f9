Imports System.Configuration

Namespace Domain
Public Class DocumentAPIServicePortalSettings

#Region " Private Variables "

    Private Shared _isPortal As Boolean

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Rereads IsPortal on every call. A missing or empty value returns the last parsed result
    ''' (initially False), and unparseable text such as "yes" gives False.
    ''' </summary>
    Public Shared Function IsPortal() As Boolean

        Dim name As String = ConfigurationManager.AppSettings.Item("IsPortal")

        If Not String.IsNullOrEmpty(name) Then

            Boolean.TryParse(name.ToString, _isPortal)

        End If

        Return _isPortal

    End Function

#End Region

End Class
End Namespace
