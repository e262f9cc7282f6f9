Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The kinds of workflow task (WorkflowTasks.Type); None means no kind.
    ''' </summary>
    Public Enum WorkflowTaskTypes
        None = 0
    End Enum

End Namespace
