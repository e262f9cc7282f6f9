Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The outcome of an iDoc export run: its errors, the sync time it took and how many documents it wrote.
    ''' </summary>
    Public Class iDocExportResults

        Public Property Errors As List(Of String) = New List(Of String)

        Public Property LastSyncTime As String

        Public Property ExportedDocumentCount As Integer

    End Class

End Namespace
