Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the ActionItems table.
    ''' </summary>
    Public Class ActionItemEntity

        Public Property ActionItemId As Integer
        Public Property Title As String
        Public Property Active As Boolean?
        Public Property SortOrder As Integer?
        Public Property Type As Integer?

    End Class

End Namespace
