Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A field of a form and whether it is a tab stop.
    ''' </summary>
    Public Class FieldOption

        Public Property FieldID As Integer

        Public Property FormID As Integer

        Public Property FieldName As String

        Public Property TabStop As Boolean?

    End Class

End Namespace
