Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A text paired with a flag, such as an option key and whether it is excluded.
    ''' </summary>
    Public Class StringBooleanContainer

        Public Property StringValue As String

        Public Property BooleanValue As Boolean

    End Class

End Namespace
