Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowTaskOptionValues table.
    ''' </summary>
    Public Class WorkflowTaskOptionValueEntity

        Public Property ID As Integer
        Public Property WorkflowTaskOptionId As Integer
        Public Property WorkflowTaskId As Integer
        Public Property OptionValue As String

    End Class

End Namespace
