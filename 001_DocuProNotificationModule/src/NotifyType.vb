''' <summary>
''' The kinds of notification the server sends.
''' </summary>
Public Enum NotifyType
    Broadcast
    ERecordingStatus
End Enum
