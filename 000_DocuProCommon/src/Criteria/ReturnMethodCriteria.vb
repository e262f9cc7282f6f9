Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Options for the return method drop-down: the source whose methods to list and a custom first item.
    ''' </summary>
    Public Class ReturnMethodCriteria

        Public Property SourceFilter As Integer?
        Public Property AddCustomFirstItem As Boolean
        Public Property CustomFirstItemText As String

    End Class

End Namespace
