Imports DocuProCommon.Enums

Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' What a list of workflow tasks is filtered on.
    ''' </summary>
    Public Class WorkflowTaskCriteria

        Public Property TypeFilter As WorkflowTaskTypes?

        Public Property ExcludedTaskKeys As List(Of WorkflowTaskKeys) = New List(Of WorkflowTaskKeys)

    End Class

End Namespace
