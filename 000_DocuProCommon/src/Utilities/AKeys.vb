Namespace Utilities.OptionKeys

    ''' <summary>
    ''' Base of the option key classes: one shared instance of each.
    ''' </summary>
    Public MustInherit Class AKeys(Of T As {AKeys(Of T), New})

        Private Shared ReadOnly _instance As New T

        Public Shared ReadOnly Property Instance As T
            Get
                Return _instance
            End Get
        End Property

    End Class

End Namespace
