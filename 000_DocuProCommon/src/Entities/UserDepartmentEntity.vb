Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserDept table.
    ''' </summary>
    Public Class UserDepartmentEntity

        Public Property UserDepartmentId As Integer
        Public Property UserId As Integer?
        Public Property DepartmentId As Integer?
        Public Property IsDefaultDepartment As Boolean?

    End Class

End Namespace
