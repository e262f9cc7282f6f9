Imports DocuProCommon.Enums

Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A workflow task as lists show it.
    ''' </summary>
    Public Class WorkflowTask

        Public Property TaskId As Integer

        Public Property TaskName As String

        Public Property SortOrder As Integer

        Public Property Group As String

        Public Property Type As WorkflowTaskTypes

        Public Property TaskKey As WorkflowTaskKeys?

    End Class

End Namespace
