Namespace DocuProCommon.Core.EventAggregation

    ''' <summary>
    ''' Hands out one instance of each event type, so publishers and subscribers meet on it.
    ''' </summary>
    Public Class EventAggregator

        Private ReadOnly _events As New Dictionary(Of Type, Object)

        Public Function GetEvent(Of TEventType As New)() As TEventType
            SyncLock _events
                Dim found As Object = Nothing
                If Not _events.TryGetValue(GetType(TEventType), found) Then
                    found = New TEventType()
                    _events.Add(GetType(TEventType), found)
                End If
                Return DirectCast(found, TEventType)
            End SyncLock
        End Function

    End Class

End Namespace
