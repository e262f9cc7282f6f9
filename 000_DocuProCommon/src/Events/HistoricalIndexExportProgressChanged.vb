Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Events

    ''' <summary>
    ''' Published as the historical-index export gets on.
    ''' </summary>
    Public Class HistoricalIndexExportProgressChanged
        Inherits CompositePresentationEvent(Of Integer)

    End Class

End Namespace
