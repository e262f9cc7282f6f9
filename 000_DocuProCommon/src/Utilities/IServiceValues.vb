Namespace Utilities.Contracts

    ''' <summary>
    ''' The address and port a service is hosted at.
    ''' </summary>
    Public Interface IServiceValues
        Property DefaultPort As String
        Property ServiceAddressValue As String
        Property ServicePortValue As String
    End Interface

End Namespace
