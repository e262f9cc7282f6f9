Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowTaskOptions table.
    ''' </summary>
    Public Class WorkflowTaskOptionEntity

        Public Property OptionId As Integer
        Public Property OptionName As String

    End Class

End Namespace
