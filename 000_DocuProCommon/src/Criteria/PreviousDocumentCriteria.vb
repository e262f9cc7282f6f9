Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Finds the document before a document number.
    ''' </summary>
    Public Class PreviousDocumentCriteria

        Public Property CurrentDocumentNumber As String
        Public Property DepartmentId As Integer?
        Public Property RecordDateTime As Date?

    End Class

End Namespace
