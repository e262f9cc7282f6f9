Namespace DocuProCommon.POCO.Lookups

    ''' <summary>
    ''' One entry of a drop-down list: the id it stands for and the text it shows.
    ''' </summary>
    Public Class StandardComboBoxItem

        Public Sub New()
        End Sub

        Public Sub New(value As Integer, displayText As String)
            Me.Value = value
            Me.DisplayText = displayText
        End Sub

        Public Property Value As Integer?

        Public Property DisplayText As String

    End Class

End Namespace
