Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of Users in the iDoc county database; UserEntityMap maps it.
    ''' </summary>
    Public Class UserEntity
        Public Property UserId As Integer
        Public Property UserName As String
        Public Property Password As String
        Public Property FullName As String
        Public Property Company As String
        Public Property RoleId As Integer?
        Public Property Active As Boolean
    End Class

End Namespace
