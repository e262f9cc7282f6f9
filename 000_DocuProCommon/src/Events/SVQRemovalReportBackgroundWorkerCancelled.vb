Imports DocuProCommon.Core.EventAggregation

Namespace DocuProCommon.Events

    ''' <summary>
    ''' Published when the user cancels the SVQ removal report while its related numbers load.
    ''' </summary>
    Public Class SVQRemovalReportBackgroundWorkerCancelled
        Inherits CompositePresentationEvent(Of Boolean)

    End Class

End Namespace
