Imports Utilities.Contracts

Namespace Utilities.Networking

    ''' <summary>
    ''' Maps a service's address and port values to its endpoint address.
    ''' </summary>
    Public Class ServerEnpointMapper

        Private ReadOnly _values As IServiceValues

        Public Sub New(ByVal values As IServiceValues)
            _values = values
        End Sub

        Public ReadOnly Property TCPAddress As String
            Get
                Return IPNetworking.ResolveTCPServer(_values.ServiceAddressValue, CInt(_values.ServicePortValue))
            End Get
        End Property

    End Class

End Namespace
