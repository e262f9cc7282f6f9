Imports System.Security
Imports System.IdentityModel.Selectors

Namespace Authentication
''' <summary>Validates and keeps the user name and password credentials of the caller.</summary>
  Public Class UserAuthenticationValidator
    Inherits UserNamePasswordValidator

#Region "Member Variables."

    <ThreadStatic()> Private Shared _userName As String
    <ThreadStatic()> Private Shared _password As String

#End Region

#Region "Properties."

    ''' <summary>Credentials username of the authenticated user.</summary>
    Public Shared ReadOnly Property UserName As String
      Get
        Return If(_userName, String.Empty)
      End Get
    End Property

    ''' <summary>Credentials password of the authenticated user.</summary>
    Public Shared ReadOnly Property Password As String
      Get
        Return If(_password, String.Empty)
      End Get
    End Property

#End Region

#Region "Protected Methods."

    ''' <summary>Validates the user/password combination.</summary>
    ''' <param name="userName">User's user name.</param>
    ''' <param name="password">User's password.</param>
    Public Overrides Sub Validate(ByVal userName As String, ByVal password As String)
      If Not String.IsNullOrEmpty(userName) AndAlso Not String.IsNullOrEmpty(password) Then
        _userName = userName
        _password = password
      Else
        Throw New SecurityException("Access Denied. Username and Password must have values.")
      End If
    End Sub

#End Region

#Region "Public Methods."

    ''' <summary>User authentication logic goes in this method.</summary>
    ''' <returns>true if the user is authenticated, otherwise false.</returns>
    Public Shared Function UserAuthenticated(username As String, password As String) As Boolean
      ' The accepted user name and password are the host's appSettings; without them every caller is refused.
      Dim acceptedUserName As String = Configuration.ConfigurationManager.AppSettings("AuthenticatedUserName")
      If Not String.IsNullOrEmpty(acceptedUserName) AndAlso username = acceptedUserName AndAlso password = Configuration.ConfigurationManager.AppSettings("AuthenticatedPassword") Then
        Return True
      Else
        Throw New SecurityException("Access denied.")
      End If

    End Function

#End Region

  End Class

End Namespace
