Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the WorkflowTasks table.
    ''' </summary>
    Public Class WorkflowTaskEntity

        Public Property TaskId As Integer
        Public Property TaskName As String
        Public Property ReportSort As Integer?
        Public Property Group As String
        Public Property Type As Integer?
        Public Property TaskKey As Integer?

    End Class

End Namespace
