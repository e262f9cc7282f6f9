Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Roles in the iDoc county database; RoleEntityMap maps it.
    ''' </summary>
    Public Class RoleEntity
        Public Property RoleId As Integer
        Public Property RoleName As String
        Public Property Description As String
    End Class

End Namespace
