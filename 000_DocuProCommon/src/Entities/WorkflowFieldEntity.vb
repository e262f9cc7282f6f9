Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowFields table.
    ''' </summary>
    Public Class WorkflowFieldEntity

        Public Property FieldId As Integer
        Public Property FieldName As String
        Public Property FieldKey As String
        Public Property ControlName As String
        Public Property ParentControl As String
        ''' <summary>
        ''' MinAutoIndexConfidence is Integer?, so Nothing, distinct from 0, means no minimum is
        ''' stored; the class puts no range on the value.
        ''' </summary>
        Public Property MinAutoIndexConfidence As Integer?
        Public Property IsContainer As Boolean?
        Public Property AllowUserMaintenance As Boolean?

    End Class

End Namespace
