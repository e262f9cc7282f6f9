' Supplies fixed client connection values through IServiceValues: both port properties read as
' "8750" and the address is looked up from this machine's name, while every setter ignores its
' value.
Imports Utilities.Contracts
Imports Utilities.Networking
Friend Class ClientServiceValues
    Implements IServiceValues


    Public Property DefaultPort As String Implements IServiceValues.DefaultPort
        Get
            Return "8750"
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property ServiceAddressValue As String Implements IServiceValues.ServiceAddressValue
        Get
            ' Looked up again on every read; no value is kept between reads.
            Return IPNetworking.GetIPV4Address(Environment.MachineName)
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property ServicePortValue As String Implements IServiceValues.ServicePortValue
        Get
            Return "8750"
        End Get
        Set(value As String)

        End Set
    End Property

End Class
