Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the UserWorkflowTasks table.
    ''' </summary>
    Public Class UserWorkflowTaskEntity

        Public Property UserWorkflowTaskId As Integer
        Public Property UserId As Integer?
        Public Property TaskId As Integer?
        Public Property DefaultView As Boolean?

    End Class

End Namespace
