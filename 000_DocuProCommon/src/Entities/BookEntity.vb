Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Books table.
    ''' </summary>
    Public Class BookEntity

        Public Property BookID As Integer
        Public Property BookName As String
        Public Property BookTypeID As Integer?

    End Class

End Namespace
