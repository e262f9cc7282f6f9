Namespace DocuProCommon.Arguments

    ''' <summary>
    ''' What a historical-index export takes: which listings, where to, and whether to zip them.
    ''' </summary>
    Public Class ExportHistoricalIndexArgs

        Public Property CreateZip As Boolean

        Public Property ExportPath As String

        Public Property HistoricalIndexId As Integer?

        Public Property IncludeRestricted As Boolean

    End Class

End Namespace
