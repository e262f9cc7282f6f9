Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowTaskSteps table.
    ''' </summary>
    Public Class WorkflowTaskStepEntity

        Public Property Id As Integer
        Public Property WorkflowTaskId As Integer
        Public Property WorkflowStepId As Integer

    End Class

End Namespace
