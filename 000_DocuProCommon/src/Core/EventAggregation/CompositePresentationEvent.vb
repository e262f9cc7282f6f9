Namespace DocuProCommon.Core.EventAggregation

    ''' <summary>
    ''' An in-process event with a payload: subscribers are called in order of subscription on the
    ''' publishing thread. A handler is unsubscribed by an equal delegate (same method and target).
    ''' </summary>
    Public Class CompositePresentationEvent(Of TPayload)

        Private ReadOnly _subscribers As New List(Of Action(Of TPayload))

        Public Sub Subscribe(action As Action(Of TPayload))
            SyncLock _subscribers
                _subscribers.Add(action)
            End SyncLock
        End Sub

        Public Sub Unsubscribe(action As Action(Of TPayload))
            SyncLock _subscribers
                _subscribers.Remove(action)
            End SyncLock
        End Sub

        Public Sub Publish(payload As TPayload)
            Dim handlers As List(Of Action(Of TPayload))
            SyncLock _subscribers
                handlers = _subscribers.ToList()
            End SyncLock
            For Each handler In handlers
                handler(payload)
            Next
        End Sub

    End Class

End Namespace
