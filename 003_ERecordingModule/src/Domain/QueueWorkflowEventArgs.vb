Namespace Domain
    ''' <summary>
    ''' Event data of IQueueManager.MoveToNextQueueCompleted.
    ''' </summary>
    Public Class QueueWorkflowEventArgs
        Inherits EventArgs
    End Class
End Namespace
