''' <summary>
''' Reads and writes the wire text of a notification: its type name, a bar, then its message.
''' </summary>
Public Class BroadcastFactory

    Public Function ConvertToNotification(ByVal notification As String) As INotification
        Dim parts = notification.Split({"|"c}, 2)
        Return New Notification With {.Type = CType([Enum].Parse(GetType(NotifyType), parts(0)), NotifyType), .Message = parts(1)}
    End Function

    Friend Shared Function ConvertToText(ByVal notification As INotification) As String
        Return String.Format("{0}|{1}", notification.Type, notification.Message)
    End Function

End Class
