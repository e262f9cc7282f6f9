Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Events

    ''' <summary>
    ''' Published when the user cancels a background job; subscribers stop at their next check.
    ''' </summary>
    Public Class BackgroundWorkerCancelled
        Inherits CompositePresentationEvent(Of Boolean)

    End Class

End Namespace
