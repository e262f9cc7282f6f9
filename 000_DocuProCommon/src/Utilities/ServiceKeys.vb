Namespace Utilities.OptionKeys

    ''' <summary>
    ''' The names of the options that hold the service settings.
    ''' </summary>
    Public Class ServiceKeys
        Inherits AKeys(Of ServiceKeys)

        Public ReadOnly Property NotificationServerAddress As String
            Get
                Return "NotificationServerAddress"
            End Get
        End Property

        Public ReadOnly Property NotificationServerPort As String
            Get
                Return "NotificationServerPort"
            End Get
        End Property

    End Class

End Namespace
