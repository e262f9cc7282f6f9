Namespace Utilities.Workflow
    ''' <summary>
    ''' A workflow task (queue) that packages move through.
    ''' </summary>
    Public Interface IWorkflowTask
        Property Id As Integer
    End Interface
End Namespace
