Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the AutoIndexPrompts table.
    ''' </summary>
    Public Class AutoIndexPromptEntity

        Public Property PromptID As Integer
        Public Property FieldKey As String
        Public Property ValueFound As String
        Public Property PromptTypeID As Integer?
        Public Property FieldEntryID As Integer?
        Public Property DocumentID As Integer?
        Public Property Handled As Boolean?

    End Class

End Namespace
