Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowTaskActionItems table.
    ''' </summary>
    Public Class WorkflowTaskActionItemEntity

        Public Property Id As Integer
        Public Property TaskId As Integer
        Public Property ActionItemId As Integer

    End Class

End Namespace
