Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Events

    ''' <summary>
    ''' Published as a background job gets on (once per item done); the payload is the count or 0.
    ''' </summary>
    Public Class BackgroundWorkerReportedProgress
        Inherits CompositePresentationEvent(Of Integer)

    End Class

End Namespace
