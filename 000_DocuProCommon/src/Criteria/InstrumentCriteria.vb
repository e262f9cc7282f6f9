Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Filters of the instrument (document type) selection list.
    ''' </summary>
    Public Class InstrumentCriteria

        Public Property DepartmentFilters As New List(Of Integer)

        Public Property OnlyDocumentItems As Boolean

        Public Property OnlyNonDocumentItems As Boolean

        Public Property BookTypeFilter As Integer?

        Public Property InstrumentGroupFilter As Integer?

    End Class

End Namespace
