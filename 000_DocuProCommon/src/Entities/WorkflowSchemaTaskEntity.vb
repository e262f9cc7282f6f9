Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowSchemaTasks table.
    ''' </summary>
    Public Class WorkflowSchemaTaskEntity

        Public Property WorkflowSchemaTaskId As Integer
        Public Property SchemaId As Integer?
        Public Property TaskId As Integer?
        Public Property TaskOrder As Integer?
        Public Property DueInHours As Integer?

    End Class

End Namespace
