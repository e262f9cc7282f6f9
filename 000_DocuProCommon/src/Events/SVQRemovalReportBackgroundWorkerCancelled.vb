Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Events

    ''' <summary>
    ''' Published when the user cancels the SVQ removal report.
    ''' </summary>
    Public Class SVQRemovalReportBackgroundWorkerCancelled
        Inherits CompositePresentationEvent(Of Boolean)

    End Class

End Namespace
