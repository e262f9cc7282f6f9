Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserRoles table.
    ''' </summary>
    Public Class UserRoleEntity

        Public Property UserRoleId As Integer
        Public Property UserId As Integer?
        Public Property RoleId As Integer?

    End Class

End Namespace
