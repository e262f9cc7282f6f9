Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Options for the book type drop-down: an extra first item and its text.
    ''' </summary>
    Public Class BookTypeCriteria

        Public Property IncludeAdditionalItemFirst As Boolean
        Public Property AdditionalFirstItemText As String

    End Class

End Namespace
