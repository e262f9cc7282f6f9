Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.DocumentAPI
Imports DocuProCommon.DocumentAPI.Document
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data

Namespace DAL
    Partial Public Class DocumentDal

#Region "API Helper"
        ''' <summary>
        ''' Adds one "Legal" string field per legal of the document, in sort order, numbered from instance 0.
        ''' </summary>
        Private Sub _LoadDocumentAPILegalFields(documentId As Integer, ByRef dataFields As List(Of documentSetDocumentField))
            Using entities = New DocuProDataContext(_connectionString)
                Dim i As Int32 = 0
                For Each legal As LegalEntity In entities.LegalEntities.Where(Function(l) l.DocumentId = documentId).OrderBy(Function(l) l.SortOrder).ToList()
                    dataFields.Add(New documentSetDocumentField() With {.name = "Legal", .instance = i.ToString(), .fieldType = "string", .Value = If(legal.Legal Is Nothing, "", legal.Legal)})
                    i = i + 1
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Searches documents for the Document API: documents with a primary instrument that match the criteria, not
        ''' restricted and validated unless the criteria shows those, at most MaxRecords of them (when above 0).
        ''' </summary>
        Public Function GetDocumentsForAPISearch(criteria As DocumentSearchCriteria(Of DocumentAPISearchResultItem)) As DocumentAPISearchResult
            Dim items As List(Of DocumentAPISearchResultItem)
            Using context As New DocuProDataContext(_connectionString)
                Dim query = From d In context.DocumentEntities
                            From di In d.DocumentInstruments
                            Where di.IsPrimary
                            Order By d.DocumentId
                            Select New DocumentAPISearchResultItem With {
                                .DocumentId = d.DocumentId,
                                .DocumentNumber = d.DocumentNumber,
                                .DepartmentId = d.DepartmentId,
                                .RecordedDate = d.DateRecorded,
                                .DocumentDate = d.DocumentDate,
                                .CreateDate = If(d.CreateDateTime, d.DateRecorded).Value,
                                .LastModifiedDate = d.LastModifiedDateTime,
                                .Notes = d.Notes,
                                .ReturnAddressLine1 = d.ReturnAddressLine1,
                                .NumberOfPages = If(d.Pages, 0),
                                .ReceiptId = If(d.ReceiptId, 0),
                                .InstrumentCode = di.InstrumentEntity.Code,
                                .IsValidated = d.ValidatedDate.HasValue,
                                .IsRestricted = If(di.InstrumentEntity.Restricted, False)}
                If criteria.HasCriteria() Then query = query.Where(criteria.ToExpression())
                If Not criteria.ShowNonValidatedDocuments Then query = query.Where(Function(item) item.IsValidated)
                If Not criteria.ShowRestrictedDocuments Then query = query.Where(Function(item) Not item.IsRestricted)
                If criteria.MaxRecords > 0 Then query = query.Take(criteria.MaxRecords)
                items = query.ToList()
            End Using

            Dim result As New DocumentAPISearchResult()
            result.DocumentSet.Document.AddRange(items.Select(Function(item) MapToDocumentSetDocument(item)))
            result.ValidatedDocumentIds.AddRange(items.Where(Function(item) item.IsValidated).Select(Function(item) item.DocumentId))
            result.DocumentCreateDates.AddRange(items.Select(Function(item) Tuple.Create(item.DocumentId, item.CreateDate)))
            Return result
        End Function
#End Region

#Region "Documents grid"
        ''' <summary>
        ''' Runs one documents-grid search (documents with their primary instrument, filtered by the criteria, at most
        ''' MaxRecords when above 0) and adds its rows to results.
        ''' </summary>
        Private Sub _RunDocumentsForDocumentsGridQuery(criteria As DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem), results As List(Of Object))
            Using context As New DocuProDataContext(_connectionString)
                Dim query = From d In context.DocumentEntities
                            From di In d.DocumentInstruments.Where(Function(x) x.IsPrimary).DefaultIfEmpty()
                            Order By d.DocumentId
                            Select New DocumentsGridDocumentQueryableItem With {
                                .DocumentId = d.DocumentId,
                                .DocumentNumber = d.DocumentNumber,
                                .DepartmentId = d.DepartmentId,
                                .RecordedDate = d.DateRecorded,
                                .InstrumentName = di.InstrumentEntity.Name,
                                .Book = di.Book,
                                .Page = di.Page}
                If criteria.HasCriteria() Then query = query.Where(criteria.ToExpression())
                If criteria.MaxRecords > 0 Then query = query.Take(criteria.MaxRecords)
                results.AddRange(query.ToList().Select(Function(item) New DocumentsGridDocument With {
                    .DocumentId = item.DocumentId,
                    .DocumentNumber = item.DocumentNumber,
                    .DepartmentId = item.DepartmentId,
                    .RecordedDate = item.RecordedDate,
                    .InstrumentName = item.InstrumentName,
                    .Book = item.Book,
                    .Page = item.Page}))
            End Using
        End Sub
#End Region

#Region "Save"
        ''' <summary>
        ''' Saves the document with the instruments, images, legals and parties it carries, then its event log (ItemId the
        ''' document's id), in one database transaction. A document with an id updates its row; its related rows with an
        ''' id stay as they are, those without are added.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
        Public Sub AddDocumentEntityWithRelatedEntities(documentEntity As DocumentEntity, eventLogEntity As EventLogEntity)
            Using context As New DocuProDataContext(_connectionString)
                Using dbTransaction = context.Database.BeginTransaction()
                    context.DocumentEntities.Add(documentEntity)
                    If documentEntity.DocumentId <> 0 Then
                        context.Entry(documentEntity).State = EntityState.Modified
                        For Each item In documentEntity.DocumentInstruments.Where(Function(x) x.DocumentInstrumentId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                        For Each item In documentEntity.Images.Where(Function(x) x.ImageId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                        For Each item In documentEntity.Legals.Where(Function(x) x.LegalId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                        For Each item In documentEntity.Parties.Where(Function(x) x.PartyId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                    End If
                    context.SaveChanges()
                    eventLogEntity.ItemId = documentEntity.DocumentId
                    context.EventLogEntities.Add(eventLogEntity)
                    context.SaveChanges()
                    dbTransaction.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Writes the book type's fields (as AddBookType maps them) onto its row; an unknown id changes nothing.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
        Public Sub UpdateBookType(bookType As BookType)
            Using context As New DocuProDataContext(_connectionString)
                Dim existing = context.BookTypeEntities.SingleOrDefault(Function(b) b.BookTypeId = bookType.BookTypeID)
                If existing IsNot Nothing Then
                    existing.TypeName = bookType.TypeName
                    existing.CurrentBookName = bookType.CurrentBookName
                    existing.MaxPagesPerBook = bookType.MaxAvailablePages
                    existing.NextAvailablePage = bookType.NextAvailablePage
                    existing.IncrementBy = bookType.IncrementType
                    existing.AutoBookEnabled = bookType.AutoBook
                    existing.CurrentVolCertName = bookType.CurrentVolCertName
                    existing.AllowOverage = bookType.AllowOverage
                    existing.AllowSpanMultipleBooks = bookType.AllowSpanMultipleBooks
                    existing.AutoRoll = bookType.AutoRoll
                    context.SaveChanges()
                End If
            End Using
        End Sub
#End Region

#Region "Read"
        ''' <summary>
        ''' Lists every source, ordered by name, with the return methods allowed for it.
        ''' </summary>
        Public Function GetSources() As List(Of DocumentSource)
            Using context As New DocuProDataContext(_connectionString)
                Dim links = context.SourceReturnMethodsEntities.ToList()
                Return context.SourceEntities.OrderBy(Function(se) se.SourceName).ToList().Select(Function(se) New DocumentSource With {
                    .SourceID = se.SourceID,
                    .SourceName = se.SourceName,
                    .DefaultReturnMethodID = se.DefaultReturnTypeID,
                    .AllowedReturnTypes = links.Where(Function(l) l.SourceID = se.SourceID).Select(Function(l) l.ReturnMethodID).ToList()}).ToList()
            End Using
        End Function

        ''' <summary>
        ''' The id of the first document (lowest id) of the department with the number and, where given, an instrument
        ''' with the book, page and vol/cert; 0 when none.
        ''' </summary>
        Public Function GetDocumentIdForDataIntegrationWizard(criteria As DataIntegrationWizardDocumentCriteria) As Integer
            Using context As New DocuProDataContext(_connectionString)
                Dim query = context.DocumentEntities.Where(Function(d) d.DocumentNumber = criteria.DocumentNumber AndAlso d.DepartmentId = criteria.DepartmentId)
                If Not String.IsNullOrWhiteSpace(criteria.Book) Then query = query.Where(Function(d) d.DocumentInstruments.Any(Function(di) di.Book = criteria.Book))
                If Not String.IsNullOrWhiteSpace(criteria.Page) Then query = query.Where(Function(d) d.DocumentInstruments.Any(Function(di) di.Page = criteria.Page))
                If Not String.IsNullOrWhiteSpace(criteria.VolCert) Then query = query.Where(Function(d) d.DocumentInstruments.Any(Function(di) di.VolCert = criteria.VolCert))
                Return query.OrderBy(Function(d) d.DocumentId).Select(Function(d) d.DocumentId).FirstOrDefault()
            End Using
        End Function
#End Region

    End Class
End Namespace
