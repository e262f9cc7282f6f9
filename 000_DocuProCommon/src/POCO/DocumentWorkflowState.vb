Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The pending workflow task of a document.
    ''' </summary>
    Public Class DocumentWorkflowState

        Public Property TaskId As Integer

        Public Property TaskKey As String

        Public Property TaskName As String

    End Class

End Namespace
