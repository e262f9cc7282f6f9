Namespace Utilities.Contracts

    ''' <summary>
    ''' The default values of a service and the names of the options that hold its address and port.
    ''' </summary>
    Public Interface IServiceKeys
        ReadOnly Property DefaultPort As String
        ReadOnly Property ServerAddressKey As String
        ReadOnly Property ServerPortKey As String
        ReadOnly Property DefaultHeartbeatInterval As String
        Property StoreAddressWhenChanged As Boolean
    End Interface

End Namespace
