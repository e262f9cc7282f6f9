Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which recorded documents to count: departments and a record-date range.
    ''' </summary>
    Public Class DocumentsRecordedCriteria

        Public Property DepartmentIds As New List(Of Integer)
        Public Property StartDate As Date?
        Public Property EndDate As Date?

    End Class

End Namespace
