Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One row of the documents (search results) grid.
    ''' </summary>
    Public Class DocumentsGridDocument

        ''' <summary>
        ''' The first eight properties match DocumentsGridDocumentQueryableItem one for one. The
        ''' three lists below have no counterpart there and start empty with each instance.
        ''' </summary>
        Public Property DocumentId As Integer
        Public Property DocumentNumber As String
        Public Property DepartmentId As Integer?
        Public Property RecordedDate As Date?
        Public Property InstrumentName As String
        Public Property Book As String
        Public Property Page As String
        Public Property IndexedBy As String
        Public Property AssessorNumber As String
        Public Property Parcels As New List(Of AssessorNumber)
        Public Property Parties As New List(Of DocumentsGridPartyItem)
        ''' <summary>
        ''' Legals uses LegalEntity from the Entities namespace, while Parties uses this namespace's
        ''' DocumentsGridPartyItem.
        ''' </summary>
        Public Property Legals As New List(Of DocuProCommon.Entities.LegalEntity)

    End Class

End Namespace
