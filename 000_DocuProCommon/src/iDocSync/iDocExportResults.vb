Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The outcome of an iDoc export or sync run: the errors it met.
    ''' </summary>
    Public Class iDocExportResults

        Public Property Errors As List(Of String) = New List(Of String)

        Public Property LastSyncTime As String

        Public Property ExportedDocumentCount As Integer

    End Class

End Namespace
