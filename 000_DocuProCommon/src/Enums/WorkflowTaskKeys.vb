Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Workflow tasks the code names (WorkflowTasks.TaskKey).
    ''' </summary>
    Public Enum WorkflowTaskKeys
        RecordConveyed = 1
    End Enum

End Namespace
