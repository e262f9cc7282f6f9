Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One documents-grid row as the search query filters it.
    ''' </summary>
    Public Class DocumentsGridDocumentQueryableItem

        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property DepartmentId As Integer?
        Public Property RecordedDate As Date?
        Public Property InstrumentName As String
        Public Property Book As String
        Public Property Page As String
        Public Property IndexedBy As String

    End Class

End Namespace
