Namespace DocuProCommon.POCO.Lookups

    ''' <summary>
    ''' One entry of a drop-down list whose value is text.
    ''' </summary>
    Public Class StringValueComboBoxItem

        Public Property Value As String

        Public Property DisplayText As String

    End Class

End Namespace
