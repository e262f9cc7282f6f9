''' <summary>
''' One log line; the timestamp is taken when the entry is constructed, not when it is shown.
''' </summary>
Public Class NotificationLogEntry
    ''' <summary>
    ''' The Message Text Property
    ''' </summary>
    Public Property Message() As String

    ''' <summary>
    ''' Gets when the event occurred
    ''' </summary>
    Public Property EntryDateTime() As DateTime

    Public Sub New()
        'Sets the default entry date time to now
        Me.EntryDateTime = DateTime.Now
    End Sub
End Class
