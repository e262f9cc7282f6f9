' Supplies the client's service settings as read-only constants: both ports always read 8750, the
' address is looked up from the local machine name on every read, and each empty setter discards
' assigned values.
Imports Utilities.Networking

Friend Class ClientServiceValues
    Implements Utilities.Contracts.IServiceValues

    Public Property DefaultPort As String Implements Utilities.Contracts.IServiceValues.DefaultPort
        Get
            Return "8750"
        End Get
        Set(value As String)
        End Set
    End Property
    Public Property ServiceAddressValue As String Implements Utilities.Contracts.IServiceValues.ServiceAddressValue
        Get
            ' Not cached, so each read repeats the lookup and reflects the current result.
            Return IPNetworking.GetIPV4Address(Environment.MachineName())
        End Get
        Set(value As String)
        End Set
    End Property
    Public Property ServicePortValue As String Implements Utilities.Contracts.IServiceValues.ServicePortValue
        Get
            Return "8750"
        End Get
        Set(value As String)
        End Set
    End Property
End Class
