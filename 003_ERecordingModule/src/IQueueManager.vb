' Defines the contract for stepping a package through successive workflow queues: phases are added
' in bulk, advanced one at a time, and completion is signalled by an event.
Imports ERecordingModule.Domain

Public Interface IQueueManager
    Event MoveToNextQueueCompleted As EventHandler(Of QueueWorkflowEventArgs)

    ''' <summary>
    ''' Queue(Of T) is first-in, first-out, so phases come out in the order they were enqueued.
    ''' </summary>
    ReadOnly Property QueuePhases As Queue(Of IQueueDefinition)
    ReadOnly Property CurrentQueue As Utilities.Workflow.IWorkflowTask
    ReadOnly Property CurrentItemsAvailable As List(Of IERecordDocument)

    Sub AddWorkflowsToQueues(definitions As List(Of IQueueDefinition))

    Sub MoveToNextQueue()

End Interface
