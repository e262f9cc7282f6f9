' Stand-in for Prism's IEventAggregator (Microsoft.Practices.Prism.Events), which no registry serves: only
' the member the files call.
Namespace Microsoft.Practices.Prism.Events

    ''' <summary>
    ''' Hands out the one instance of each event type, so publishers and subscribers meet on it.
    ''' </summary>
    Public Interface IEventAggregator

        Function GetEvent(Of TEventType As {EventBase, New})() As TEventType

    End Interface

End Namespace
