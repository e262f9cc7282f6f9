Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Selects one option by key, optionally for one user or workstation, and carries the value to
    ''' write, the defaults a reader falls back to and the key that encrypts a value on add.
    ''' </summary>
    Public Class OptionCriteria

        Public Sub New()
        End Sub

        Public Sub New(optionKey As String)
            Me.OptionKey = optionKey
        End Sub

        Public Property OptionKey As String

        Public Property OptionValue As String

        Public Property UserId As Integer?

        Public Property WorkstationName As String

        Public Property DefaultBooleanValue As Boolean?

        Public Property DefaultStringValue As String

        Public Property DefaultIntegerValue As Integer?

        Public Property EncryptionKey As String

    End Class

End Namespace
