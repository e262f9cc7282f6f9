Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A book type as the book type list shows it.
    ''' </summary>
    Public Class BookTypeListItem

        Public Property BookTypeID As Integer

        Public Property TypeName As String

        Public Property CurrentBookName As String

        Public Property NextAvailablePage As Integer?

        Public Property AutoBook As Boolean

    End Class

End Namespace
