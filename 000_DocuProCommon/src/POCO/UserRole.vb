Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A role given to a user.
    ''' </summary>
    Public Class UserRole

        Public Property RoleId As Integer

        Public Property RoleName As String

    End Class

End Namespace
