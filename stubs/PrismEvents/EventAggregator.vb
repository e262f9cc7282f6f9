' Stand-in for Prism's EventAggregator (Microsoft.Practices.Prism.Events), which no registry serves.
Namespace Microsoft.Practices.Prism.Events

    ''' <summary>
    ''' Keeps one instance of each event type for the life of the aggregator.
    ''' </summary>
    Public Class EventAggregator
        Implements IEventAggregator

        Private ReadOnly _events As New Dictionary(Of Type, EventBase)

        Public Function GetEvent(Of TEventType As {EventBase, New})() As TEventType Implements IEventAggregator.GetEvent
            SyncLock _events
                Dim existing As EventBase = Nothing
                If Not _events.TryGetValue(GetType(TEventType), existing) Then
                    existing = New TEventType()
                    _events.Add(GetType(TEventType), existing)
                End If
                Return DirectCast(existing, TEventType)
            End SyncLock
        End Function

    End Class

End Namespace
