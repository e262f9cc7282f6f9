Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowSchemaFields table.
    ''' </summary>
    Public Class WorkflowSchemaFieldEntity

        Public Property SchemaFieldId As Integer
        Public Property SchemaId As Integer?
        Public Property FieldId As Integer?
        ''' <summary>
        ''' Required, ReKey and Warning are nullable Booleans, so each can be True, False or
        ''' Nothing; SchemaId and FieldId are nullable too.
        ''' </summary>
        Public Property Required As Boolean?
        Public Property ReKey As Boolean?
        Public Property Warning As Boolean?

    End Class

End Namespace
