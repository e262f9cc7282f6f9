Imports System.ServiceModel

Public Enum BindingValueType
    NetTcp
End Enum

''' <summary>
''' The bindings the notification clients and server talk over.
''' </summary>
Public Class ServiceBindings

    Public Shared Function TCPBindings(Optional ByVal type As BindingValueType = BindingValueType.NetTcp) As NetTcpBinding
        Return New NetTcpBinding(SecurityMode.None)
    End Function

End Class
