Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Workflow tasks an event log entry can record (EventLog.WorkflowTaskID; 0 means none).
    ''' </summary>
    Public Enum WorkflowTaskKeys
        RecordConveyed = 1
    End Enum

End Namespace
