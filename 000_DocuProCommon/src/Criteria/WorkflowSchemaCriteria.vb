Imports DocuProCommon.Enums

Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' What a list of workflow schemas is filtered on (None: no filter).
    ''' </summary>
    Public Class WorkflowSchemaCriteria

        Public Property WorkflowTaskTypeFilter As WorkflowTaskTypes

    End Class

End Namespace
