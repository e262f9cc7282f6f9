''' <summary>
''' Pairs a workflow task with lists of documents and action items.
''' </summary>
Public Interface IQueueDefinition

    Property Documents As List(Of IERecordDocument)
    Property ActionItems As List(Of IActionItem)
    Property Queue As Utilities.Workflow.IWorkflowTask


End Interface
