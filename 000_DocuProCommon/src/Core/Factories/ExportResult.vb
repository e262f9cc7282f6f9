Namespace DocuProCommon.Core.Factories

    ''' <summary>
    ''' The outcome of an upload by one of the export factories.
    ''' </summary>
    Public Class ExportResult
        Inherits AExportResult

    End Class

End Namespace
