Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the RoleKeys table.
    ''' </summary>
    Public Class RoleKeyEntity

        Public Property RoleKeyId As Integer
        Public Property KeyId As String
        Public Property RoleId As Integer?

    End Class

End Namespace
