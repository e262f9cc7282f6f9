Imports System.IdentityModel.Selectors

''' <summary>
''' Validator that accepts any non-empty username and password. It stores the pair per thread so
''' that connectors can forward it with each call.
''' </summary>
Public Class DocumentWebAPIAuthenticationValidator
    Inherits UserNamePasswordValidator

    ''' <summary>
    ''' ThreadStatic gives every thread its own copy, so a thread that never ran Validate reads an
    ''' empty string from the properties.
    ''' </summary>
    <ThreadStatic>
    Private Shared _userName As String
    <ThreadStatic>
    Private Shared _password As String

    Public Shared ReadOnly Property UserName() As String
        Get
            Return If(_userName, String.Empty)
        End Get
    End Property

    Public Shared ReadOnly Property Password() As String
        Get
            Return If(_password, String.Empty)
        End Get
    End Property

    Public Overrides Sub Validate(user As String, userPassword As String)

        ' For example, ("a", "") throws, and any pair stored earlier on this thread stays as it
        ' was.
        If Not String.IsNullOrEmpty(user) AndAlso Not String.IsNullOrEmpty(userPassword) Then
            _userName = user
            _password = userPassword
        Else

            Throw New System.Security.SecurityException("Access Denied. Username and Password must have values.")

        End If
    End Sub

End Class
