Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which documents' ids to list: departments and a record-date range.
    ''' </summary>
    Public Class GetDocumentIdsCriteria

        Public Property DepartmentIds As New List(Of Integer)
        Public Property StartRecordDate As Date?
        Public Property EndRecordDate As Date?

    End Class

End Namespace
