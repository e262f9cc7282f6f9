' Returns the documents that have a primary instrument and match the resync criteria. It composes
' one query joining documents to their primary instruments, narrows it with each criterion that is
' set, and runs it once inside a data context opened for this call.
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports MoreLinq

Namespace DAL
Partial Public Class DocumentDal

    Public Function GetDocumentsForResync(criteria As DocumentResyncCriteria) As List(Of DocumentEntity)
        Dim documents As New List(Of DocumentEntity)()

        ' The context is disposed at End Using, so the query must be materialized before
        ' returning.
        Using context = New DocuProDataContext(_connectionString)
            Dim documentQuery = (
                From de In context.DocumentEntities
                Join di In context.DocumentInstrumentEntities On de.DocumentId Equals di.DocumentId
                Where di.IsPrimary).Select(Function(x) New With {
                    Key .Document = x.de,
                    Key .Instrument = x.di
               })


            ' Start date alone matches that exact recorded date; with both dates the range is
            ' inclusive; end date alone applies no date filter.
            If criteria.StartDateRecorded.HasValue AndAlso Not criteria.EndDateRecorded.HasValue Then
                documentQuery = documentQuery.Where(Function(item) item.Document.DateRecorded.HasValue _
                                                     AndAlso item.Document.DateRecorded.Value = criteria.StartDateRecorded.Value)

            ElseIf criteria.StartDateRecorded.HasValue AndAlso criteria.EndDateRecorded.HasValue Then

                documentQuery = documentQuery.Where(Function(item) item.Document.DateRecorded.HasValue _
                                                     AndAlso item.Document.DateRecorded.Value >= criteria.StartDateRecorded.Value _
                                                     AndAlso item.Document.DateRecorded.Value <= criteria.EndDateRecorded.Value)

            End If


            If Not String.IsNullOrWhiteSpace(criteria.StartDocumentNumber) Then
                ' Document numbers are compared as strings, so a range from "2" to "9" also admits
                ' "10".
                documentQuery = documentQuery.Where(Function(item) item.Document.DocumentNumber >= criteria.StartDocumentNumber)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.EndDocumentNumber) Then
                documentQuery = documentQuery.Where(Function(item) item.Document.DocumentNumber <= criteria.EndDocumentNumber)
            End If

            'Department
            If criteria.DepartmentIds.Count > 0 Then
                ' An empty department list leaves departments unfiltered.
                documentQuery = documentQuery.Where(Function(item) criteria.DepartmentIds.Contains(item.Document.DepartmentId.Value))
            End If

            'Book
            If Not String.IsNullOrEmpty(criteria.Book) Then
                documentQuery = documentQuery.Where(Function(item) item.Instrument.Book = criteria.Book)
            End If

            'Instrument ID
            If criteria.InstrumentId.HasValue Then
                documentQuery = documentQuery.Where(Function(item) item.Instrument.InstrumentId = criteria.InstrumentId.Value)
            End If

            ' The query executes here; a document joined to several primary instrument rows
            ' appears once per row.
            documents = documentQuery.Select(Function(item) item.Document).ToList()


            Return documents
        End Using
    End Function

End Class
End Namespace
