Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' The outcome of writing the historical-index files for iDoc: counts and error texts.
    ''' </summary>
    Public Class iDocHistoricalIndexExportResults

        Public Property Errors As New List(Of String)

        Public Property ExportedDocumentCount As Integer

        Public Property ExportedImageCount As Integer

    End Class

End Namespace
