Imports System.IdentityModel.Selectors
Public Class UserAuthenticationValidator
    Inherits UserNamePasswordValidator

    ''' <summary>
    ''' ThreadStatic gives each thread its own copy, so credentials stored by Validate are visible
    ''' only to code that runs later on that same thread; other threads see Nothing.
    ''' </summary>
    <System.ThreadStatic()> Private Shared _userName As String
    <System.ThreadStatic()> Private Shared _password As String


    Public Shared ReadOnly Property UserName() As String
        Get
            ' Returns an empty string instead of Nothing when Validate has not yet stored a name
            ' on the current thread.
            Return If(_userName, String.Empty)
        End Get
    End Property


    Public Shared ReadOnly Property Password() As String
        Get
            Return If(_password, String.Empty)
        End Get
    End Property

#Region "Overrides"
    ''' <summary>
    ''' Accepts any pair in which both values are non-empty and keeps it for the current thread;
    ''' nothing else is checked here.
    ''' </summary>
    Public Overrides Sub Validate(ByVal userName As String, ByVal password As String)
        If (Not String.IsNullOrEmpty(userName) _
                    AndAlso Not String.IsNullOrEmpty(password)) Then
            UserAuthenticationValidator._userName = userName
            UserAuthenticationValidator._password = password
        Else
            ' A null or empty value in either argument ends the call here, and nothing is stored.
            Throw New Security.SecurityException("Access Denied. Username and Password must have values.")
        End If
    End Sub
#End Region


    Public Shared Function UserAuthenticated(ByVal username As String, ByVal password As String) As Boolean

        ' The same check as Authentication.UserAuthenticationValidator: the host's appSettings, every caller
        ' refused without them.
        Return Authentication.UserAuthenticationValidator.UserAuthenticated(username, password)

    End Function
End Class
