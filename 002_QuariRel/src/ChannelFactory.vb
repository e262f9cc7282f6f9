' Stand-in for one member of System.ServiceModel.ChannelFactory(Of TChannel) that fails under Mono 6.8: its
' parameterless constructor leaves Endpoint Nothing there, where .NET gives a new endpoint of the contract
' for the caller to fill with a binding and an address.
Imports System.ServiceModel.Description

Friend Class ChannelFactory(Of TChannel)
    Inherits System.ServiceModel.ChannelFactory(Of TChannel)

    Public Sub New()
        MyBase.New(New ServiceEndpoint(ContractDescription.GetContract(GetType(TChannel))))
    End Sub
End Class
