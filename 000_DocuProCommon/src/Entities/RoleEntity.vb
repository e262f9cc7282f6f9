Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Roles table.
    ''' </summary>
    Public Class RoleEntity

        Public Property RoleId As Integer
        Public Property RoleName As String
        Public Property Description As String

    End Class

End Namespace
