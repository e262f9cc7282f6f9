Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A text with a number, such as an input name with its maximum length.
    ''' </summary>
    Public Class StringIntegerContainer

        Public Sub New()
        End Sub

        Public Sub New(stringValue As String, integerValue As Integer)
            Me.StringValue = stringValue
            Me.IntegerValue = integerValue
        End Sub

        Public Property StringValue As String

        Public Property IntegerValue As Integer

    End Class

End Namespace
