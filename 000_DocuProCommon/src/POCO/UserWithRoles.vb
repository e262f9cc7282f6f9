Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An active user with the roles given to the user.
    ''' </summary>
    Public Class UserWithRoles

        Public Property UserId As Integer

        Public Property Username As String

        Public Property Roles As List(Of UserRole)

    End Class

End Namespace
