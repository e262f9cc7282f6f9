Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The lowest auto-index confidence a workflow field accepts.
    ''' </summary>
    Public Class AutoIndexConfidence

        Public Property FieldKey As String

        Public Property MinAutoIndexConfidence As Integer

    End Class

End Namespace
