' Supplies notification-service connection defaults to IServiceKeys: fixed port and heartbeat
' strings, with address and port key names read from ServiceKeys.Instance.
Imports Utilities.OptionKeys
Imports Utilities.Contracts

Public Class ServiceDefaultKeys
    Inherits AKeys(Of ServiceDefaultKeys)
    Implements IServiceKeys

    Public ReadOnly Property DefaultPort As String Implements IServiceKeys.DefaultPort
        Get
            ' Kept as a string to match the interface's String type.
            Return "8737"
        End Get
    End Property

    Public ReadOnly Property ServerAddressKey As String Implements IServiceKeys.ServerAddressKey
        Get
            ' Read afresh from ServiceKeys.Instance on each access; nothing is cached here.
            Return ServiceKeys.Instance.NotificationServerAddress
        End Get
    End Property

    Public ReadOnly Property ServerPortKey As String Implements IServiceKeys.ServerPortKey
        Get
            Return ServiceKeys.Instance.NotificationServerPort
        End Get
    End Property

    Public ReadOnly Property DefaultHeartbeatInterval As String Implements IServiceKeys.DefaultHeartbeatInterval
        Get
            Return "2"
        End Get
    End Property

    ''' <summary>
    ''' The only writable member; starts as True.
    ''' </summary>
    Public Property StoreAddressWhenChanged As Boolean = True Implements IServiceKeys.StoreAddressWhenChanged
End Class
