Namespace DocuProCommon.POCO

    ''' <summary>
    ''' The smallest document search row: id, number, department, record date, instrument groups.
    ''' </summary>
    Public Class MinimalDocumentSearchResult

        Public Property DepartmentId As Integer
        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property RecordedDate As Date?
        Public Property InstrumentGroupIds As List(Of Integer?)

    End Class

End Namespace
