Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of RoleKeys in the iDoc county database; RoleKeyEntityMap maps it.
    ''' </summary>
    Public Class RoleKeyEntity
        Public Property RoleKeyId As Integer
        Public Property RoleId As Integer?
        Public Property KeyId As String
    End Class

End Namespace
