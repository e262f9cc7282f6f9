Imports System.ServiceModel
Imports System.ServiceModel.Channels

Public Enum BindingValueType
    NetTcp
End Enum

''' <summary>
''' The bindings the notification clients and server talk over.
''' </summary>
Public Class ServiceBindings

    Public Shared Function TCPBindings(Optional ByVal type As BindingValueType = BindingValueType.NetTcp) As NetTcpBinding
        Return New TcpBinding
    End Function

    ''' <summary>
    ''' Net.tcp without security and without the transaction-flow element, which carries nothing here: Mono 6.8
    ''' puts that element in every net.tcp channel, and each one opened leaves an undisposed TransactionScope
    ''' on its thread, which EF refuses once the channel has closed.
    ''' </summary>
    Private Class TcpBinding
        Inherits NetTcpBinding

        Public Sub New()
            MyBase.New(SecurityMode.None)
        End Sub

        Public Overrides Function CreateBindingElements() As BindingElementCollection
            Dim elements = MyBase.CreateBindingElements()
            For Each element In elements.FindAll(Of TransactionFlowBindingElement)()
                elements.Remove(element)
            Next
            Return elements
        End Function
    End Class

End Class
