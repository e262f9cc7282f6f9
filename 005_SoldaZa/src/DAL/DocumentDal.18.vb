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
            ' Opens its own context just for this read. The caller's list is appended to, not
            ' replaced, so any fields already in dataFields stay ahead of the legal fields.
            Using entities = New DocuProDataContext(_connectionString)
                Dim i As Int32 = 0
                ' ToList reads the legals into memory before the loop, so the query runs once. The
                ' SortOrder ordering decides which legal gets which instance: legals with sort
                ' orders 5, 1 and 9 become instances 0 (sort 1), 1 (sort 5) and 2 (sort 9).
                For Each legal As LegalEntity In entities.LegalEntities.Where(Function(l) l.DocumentId = documentId).OrderBy(Function(l) l.SortOrder).ToList()
                    ' A legal with no text gets an empty string, so every field carries a value.
                    ' Instance is the counter written as text: "0", "1", and so on.
                    dataFields.Add(New documentSetDocumentField() With {.name = "Legal", .instance = i.ToString(), .fieldType = "string", .Value = If(legal.Legal Is Nothing, "", legal.Legal)})
                    ' The counter moves only after a field is added, so instance numbers run from
                    ' 0 with no gaps.
                    i = i + 1
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Searches documents for the Document API: documents with a primary instrument that match the criteria, not
        ''' restricted and validated unless the criteria shows those, at most MaxRecords of them (when above 0).
        ''' </summary>
        Public Function GetDocumentsForAPISearch(criteria As DocumentSearchCriteria(Of DocumentAPISearchResultItem)) As DocumentAPISearchResult
            ' Filled inside the context scope and used after it. The mapping below works on the
            ' materialised list, so no query runs once the context is disposed.
            Dim items As List(Of DocumentAPISearchResultItem)
            Using context As New DocuProDataContext(_connectionString)
                ' The inner From over DocumentInstruments, filtered to IsPrimary, works as an
                ' inner join. A document with no primary instrument yields no item, and a document
                ' with two primary instruments yields two items with the same DocumentId.
                ' CreateDate is CreateDateTime, or DateRecorded when that is null. Pages and
                ' ReceiptId become 0 when null. An instrument whose Restricted flag is null counts
                ' as not restricted.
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
                                .FileNumber = d.FileNumber,
                                .IsValidated = d.ValidatedDate.HasValue,
                                .IsRestricted = If(di.InstrumentEntity.Restricted, False)}
                ' The criteria's expression is applied to the projected items, not to the
                ' entities, so it can only refer to DocumentAPISearchResultItem properties. It is
                ' added only when HasCriteria returns True.
                If criteria.HasCriteria() Then query = query.Where(criteria.ToExpression())
                ' IsValidated is true exactly when ValidatedDate is set, so this drops documents
                ' that were never validated.
                If Not criteria.ShowNonValidatedDocuments Then query = query.Where(Function(item) item.IsValidated)
                If Not criteria.ShowRestrictedDocuments Then query = query.Where(Function(item) Not item.IsRestricted)
                ' Take comes after every filter and after the ordering by DocumentId. With
                ' MaxRecords = 50 the result is the 50 lowest-id documents that pass all filters.
                ' A value of 0 or below sets no limit.
                If criteria.MaxRecords > 0 Then query = query.Take(criteria.MaxRecords)
                ' The composed query goes to the database here, once.
                items = query.ToList()
            End Using

            ' Builds three views of the same items, each kept in the DocumentId order the query
            ' produced.
            Dim result As New DocumentAPISearchResult()
            ' Each item becomes a document-set document through MapToDocumentSetDocument.
            result.DocumentSet.Document.AddRange(items.Select(Function(item) MapToDocumentSetDocument(item)))
            ' Lists only validated items. When ShowNonValidatedDocuments is off, the earlier
            ' filter has already made every item validated, so this holds every id.
            result.ValidatedDocumentIds.AddRange(items.Where(Function(item) item.IsValidated).Select(Function(item) item.DocumentId))
            ' Pairs each id with its CreateDate, which is already DateRecorded when CreateDateTime
            ' was null.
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
            ' Rows are mapped and appended before the context is disposed. The results list may
            ' already hold rows from earlier runs, and those stay in front.
            Using context As New DocuProDataContext(_connectionString)
                ' DefaultIfEmpty makes this a left join. A document without a primary instrument
                ' still yields a row, with InstrumentName, Book and Page null. A document with two
                ' primary instruments yields two rows.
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
                ' The criteria expression targets the projected grid item, so it can test the
                ' instrument's name, book and page as well as the document's own fields.
                If criteria.HasCriteria() Then query = query.Where(criteria.ToExpression())
                ' The limit is applied after ordering and filtering, so it keeps the lowest-id
                ' matching rows.
                If criteria.MaxRecords > 0 Then query = query.Take(criteria.MaxRecords)
                ' ToList runs the query. The copy into DocumentsGridDocument then happens in
                ' memory, one object per row, field for field.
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
            ' One context and one transaction cover both SaveChanges calls, so the document and
            ' its event log row are committed together. If either save throws, Commit is never
            ' reached, and disposing the uncommitted transaction rolls it back.
            Using context As New DocuProDataContext(_connectionString)
                Using dbTransaction = context.Database.BeginTransaction()
                    ' Add marks the document and every related entity it reaches as Added. For a
                    ' new document (DocumentId 0) that state stands, so every instrument, image,
                    ' legal and party is inserted along with it.
                    context.DocumentEntities.Add(documentEntity)
                    ' A non-zero id marks an existing document. Its state becomes Modified, so all
                    ' of its mapped columns are written as an update. Related rows that already
                    ' have an id are set to Unchanged, so they are neither inserted again nor
                    ' updated. Related rows with id 0 stay Added and are inserted.
                    If documentEntity.DocumentId <> 0 Then
                        context.Entry(documentEntity).State = EntityState.Modified
                        ' For example, an existing document holding instruments with ids 12 and 0
                        ' leaves instrument 12 as it is and inserts the other one with its DocID
                        ' set.
                        For Each item In documentEntity.DocumentInstruments.Where(Function(x) x.DocumentInstrumentId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                        For Each item In documentEntity.Images.Where(Function(x) x.ImageId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                        For Each item In documentEntity.Legals.Where(Function(x) x.LegalId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                        For Each item In documentEntity.Parties.Where(Function(x) x.PartyId <> 0) : context.Entry(item).State = EntityState.Unchanged : Next
                    End If
                    ' This first save assigns the identity DocumentId to a new document, and the
                    ' event log needs that id next.
                    context.SaveChanges()
                    ' Read after the save, so for a new document ItemId holds the generated id
                    ' rather than 0.
                    eventLogEntity.ItemId = documentEntity.DocumentId
                    context.EventLogEntities.Add(eventLogEntity)
                    ' The second save inserts the event log row inside the same transaction.
                    context.SaveChanges()
                    ' Neither row becomes permanent until both saves have succeeded.
                    dbTransaction.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Writes the book type's fields (as AddBookType maps them) onto its row; an unknown id changes nothing.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ObjectSpaceTest)>
        Public Sub UpdateBookType(bookType As BookType)
            ' The row is read as a tracked entity, changed and saved through the same context, so
            ' the update covers only the columns whose values actually changed.
            Using context As New DocuProDataContext(_connectionString)
                ' SingleOrDefault throws if more than one row has the id, and returns Nothing when
                ' none does.
                Dim existing = context.BookTypeEntities.SingleOrDefault(Function(b) b.BookTypeId = bookType.BookTypeID)
                If existing IsNot Nothing Then
                    existing.TypeName = bookType.TypeName
                    existing.CurrentBookName = bookType.CurrentBookName
                    ' The property names differ between the two types: MaxAvailablePages goes to
                    ' MaxPagesPerBook, IncrementType to IncrementBy, and AutoBook to
                    ' AutoBookEnabled.
                    existing.MaxPagesPerBook = bookType.MaxAvailablePages
                    existing.NextAvailablePage = bookType.NextAvailablePage
                    existing.IncrementBy = bookType.IncrementType
                    existing.AutoBookEnabled = bookType.AutoBook
                    existing.CurrentVolCertName = bookType.CurrentVolCertName
                    existing.AllowOverage = bookType.AllowOverage
                    existing.AllowSpanMultipleBooks = bookType.AllowSpanMultipleBooks
                    existing.AutoRoll = bookType.AutoRoll
                    ' Saves only when the row was found, so an unknown id runs only the lookup.
                    context.SaveChanges()
                End If
            End Using
        End Sub
#End Region

#Region "Export and charts"
        ''' <summary>
        ''' Documents of the departments (all when none given) recorded from the start date through the whole end day
        ''' (either bound open when not given).
        ''' </summary>
        Private Shared Function _FilterDocuments(documents As IQueryable(Of DocumentEntity), departmentIds As List(Of Integer), startDate As Date?, endDate As Date?) As IQueryable(Of DocumentEntity)
            ' The list becomes an IN test over DeptID, and a document with a null DeptID never
            ' matches it. Nothing or an empty list adds no filter, so every department is
            ' included.
            If departmentIds IsNot Nothing AndAlso departmentIds.Any() Then documents = documents.Where(Function(d) departmentIds.Contains(d.DepartmentId.Value))
            If startDate.HasValue Then
                ' Copied to a local so the expression captures a plain Date. The start bound is
                ' inclusive and keeps its time part: a start of 3 Mar 10:00 skips documents
                ' recorded earlier that day.
                Dim fromDate = startDate.Value
                documents = documents.Where(Function(d) d.DateRecorded >= fromDate)
            End If
            If endDate.HasValue Then
                ' The end bound drops its time and moves to the next midnight as an exclusive
                ' limit. An end of 5 Mar 14:30 becomes "before 6 Mar 00:00", so all of 5 Mar
                ' counts.
                Dim beforeDate = endDate.Value.Date.AddDays(1)
                ' A null DateRecorded fails both comparisons in SQL, so a document with no
                ' recorded date is dropped whenever either bound is given.
                documents = documents.Where(Function(d) d.DateRecorded < beforeDate)
            End If
            ' The query has not run yet. Each caller adds to it and runs it on its own context.
            Return documents
        End Function

        ''' <summary>
        ''' The document with its primary instrument and department, for an extract; Nothing when it does not exist.
        ''' </summary>
        Public Function GetDocumentForExtract(documentId As Integer) As DocumentExtract
            Using context As New DocuProDataContext(_connectionString)
                ' Both joins are left joins, so a document without a primary instrument or a
                ' matching department still gives a result, with those fields null. FirstOrDefault
                ' returns Nothing for an unknown id and keeps a single row when several primary
                ' instruments match.
                Return (From d In context.DocumentEntities
                        From di In d.DocumentInstruments.Where(Function(x) x.IsPrimary).DefaultIfEmpty()
                        From dept In context.DepartmentEntities.Where(Function(x) x.DepartmentId = d.DepartmentId).DefaultIfEmpty()
                        Where d.DocumentId = documentId
                        Select New DocumentExtract With {
                            .DocumentId = d.DocumentId,
                            .DocumentNumber = d.DocumentNumber,
                            .DepartmentName = dept.DepartmentName,
                            .InstrumentName = di.InstrumentEntity.Name,
                            .Book = di.Book,
                            .Page = di.Page,
                            .VolCert = di.VolCert,
                            .RecordDateTime = d.DateRecorded,
                            .DocumentDate = d.DocumentDate,
                            .Pages = d.Pages,
                            .Notes = d.Notes}).FirstOrDefault()
            End Using
        End Function

        ''' <summary>
        ''' The ids, in order, of the documents of the departments recorded within the range.
        ''' </summary>
        Public Function GetDocumentIds(criteria As GetDocumentIdsCriteria) As List(Of Integer)
            Using context As New DocuProDataContext(_connectionString)
                ' With no departments and no dates given, nothing is filtered, so this returns the
                ' id of every document, ascending.
                Return _FilterDocuments(context.DocumentEntities, criteria.DepartmentIds, criteria.StartRecordDate, criteria.EndRecordDate).
                    Select(Function(d) d.DocumentId).OrderBy(Function(id) id).ToList()
            End Using
        End Function

        ''' <summary>
        ''' How many documents of the departments were recorded within the range.
        ''' </summary>
        Public Function GetDocumentsRecordedCount(criteria As DocumentsRecordedCriteria) As Integer
            Using context As New DocuProDataContext(_connectionString)
                ' The HasValue test matters only when no date bound is given. With a bound,
                ' documents without a recorded date are already gone; without one, they would
                ' otherwise be counted.
                Return _FilterDocuments(context.DocumentEntities, criteria.DepartmentIds, criteria.StartDate, criteria.EndDate).Count(Function(d) d.DateRecorded.HasValue)
            End Using
        End Function

        ''' <summary>
        ''' One point per day (or hour, labelled by the hour) and source with the number of documents recorded then, and
        ''' the e-recorded ones broken down by vendor.
        ''' </summary>
        Public Function GetRecordingVolumeBySourceChartData(criteria As RecordingVolumeBySourceCriteria) As List(Of RecordingVolumeBySourceDataPoint)
            ' Raw rows are read first and grouped in memory afterwards, because the grouping key
            ' depends on the hourly switch and on date parts.
            Dim items As List(Of InitialRecordingVolumeBySourceDataPoint)
            Using context As New DocuProDataContext(_connectionString)
                ' Left join to the vendor: a document without a vendor keeps its row, with
                ' ERecordingVendor null. Documents with no recorded date are dropped, so
                ' RecordDate can read .Value. A null IsERecorded counts as not e-recorded.
                items = (From d In _FilterDocuments(context.DocumentEntities, criteria.DepartmentIds, criteria.StartDate, criteria.EndDate)
                         From v In context.EVendorEntities.Where(Function(x) x.EVendorID = d.EVendorId).DefaultIfEmpty()
                         Where d.DateRecorded.HasValue
                         Select New InitialRecordingVolumeBySourceDataPoint With {
                             .Source = d.Source,
                             .RecordDate = d.DateRecorded.Value,
                             .IsERecorded = If(d.IsERecorded, False),
                             .ERecordingVendor = v.VendorName}).ToList()
            End Using

            Dim points As New List(Of RecordingVolumeBySourceDataPoint)
            ' In hourly mode the recorded time is truncated to the hour, otherwise to the day, and
            ' a null source becomes an empty string. For one source, 4 Mar 09:15 and 4 Mar 09:50
            ' fall in the 09:00 bucket hourly and in the 00:00 bucket daily. Key properties make
            ' the anonymous type compare by value, so equal keys land in one group.
            For Each group In items.GroupBy(Function(i) New With {Key .Argument = If(criteria.IsHourly, i.RecordDate.Date.AddHours(i.RecordDate.Hour), i.RecordDate.Date), Key .Source = If(i.Source, "")})
                ' Value counts every document in the bucket, e-recorded or not. The hourly label
                ' comes from _DetermineHourlyChartLabel given the hour (0–23). The daily label is
                ' the short date in the current culture.
                Dim point As New RecordingVolumeBySourceDataPoint With {
                    .Argument = group.Key.Argument,
                    .Source = group.Key.Source,
                    .Value = group.Count(),
                    .Label = If(criteria.IsHourly, _DetermineHourlyChartLabel(group.Key.Argument.Hour), group.Key.Argument.ToShortDateString())}
                ' Only the bucket's e-recorded rows go to the vendor breakdown. A bucket with none
                ' passes an empty list.
                _LoadERecordingBreakdownsForRecordingVolumeBySource(point, group.Where(Function(i) i.IsERecorded).ToList())
                points.Add(point)
            Next
            ' Group order follows the data, so the points are sorted here by time and then by
            ' source.
            Return points.OrderBy(Function(p) p.Argument).ThenBy(Function(p) p.Source).ToList()
        End Function

        ''' <summary>
        ''' The documents an export takes (the ids given, else those of the departments within the range), ordered by id,
        ''' with their primary instrument, department and book type; the related rows are loaded by the caller.
        ''' </summary>
        Public Function GetDocumentsForExport(criteria As DocumentExportCriteria) As List(Of DocumentExportResult)
            Using context As New DocuProDataContext(_connectionString)
                ' The department and date filters always apply, and DocumentIds only narrows their
                ' result. A given id whose document falls outside the departments or range is not
                ' returned.
                Dim documents = _FilterDocuments(context.DocumentEntities, criteria.DepartmentIds, criteria.StartRecordDate, criteria.EndRecordDate)
                If criteria.DocumentIds IsNot Nothing AndAlso criteria.DocumentIds.Any() Then
                    ' Copied to a local so the expression captures just the list. It becomes an IN
                    ' test over DocID.
                    Dim ids = criteria.DocumentIds
                    documents = documents.Where(Function(d) ids.Contains(d.DocumentId))
                End If
                ' All three joins are left joins, so a missing primary instrument, department or
                ' book type leaves those fields null. The book type is reached through the primary
                ' instrument's instrument, so without one BookTypeName is null too. A document
                ' with two primary instruments gives two rows. A null Restricted flag counts as
                ' not restricted.
                Return (From d In documents
                        From di In d.DocumentInstruments.Where(Function(x) x.IsPrimary).DefaultIfEmpty()
                        From dept In context.DepartmentEntities.Where(Function(x) x.DepartmentId = d.DepartmentId).DefaultIfEmpty()
                        From bt In context.BookTypeEntities.Where(Function(x) x.BookTypeId = di.InstrumentEntity.BookTypeId).DefaultIfEmpty()
                        Order By d.DocumentId
                        Select New DocumentExportResult With {
                            .DocumentId = d.DocumentId,
                            .DocumentNumber = d.DocumentNumber,
                            .DocumentNumberPadded = d.DocumentNumberPadded,
                            .Pages = d.Pages,
                            .CreateDateTime = d.CreateDateTime,
                            .Book = di.Book,
                            .Page = di.Page,
                            .VolCert = di.VolCert,
                            .InstrumentId = di.InstrumentId,
                            .InstrumentName = di.InstrumentEntity.Name,
                            .IsRestricted = If(di.InstrumentEntity.Restricted, False),
                            .RecordDateTime = d.DateRecorded,
                            .DocumentDate = d.DocumentDate,
                            .ReturnTo = d.ReturnTo,
                            .ReturnAddressLine1 = d.ReturnAddressLine1,
                            .ReturnAddressLine2 = d.ReturnAddressLine2,
                            .ReturnCity = d.ReturnCity,
                            .ReturnState = d.ReturnState,
                            .ReturnZip = d.ReturnZip,
                            .DateReturned = d.DateReturned,
                            .ValidatedDate = d.ValidatedDate,
                            .Notes = d.Notes,
                            .UCCDescription = d.UCCDescription,
                            .FileNumber = d.FileNumber,
                            .ReleasedBy = d.ReleasedBy,
                            .BookTypeName = bt.TypeName,
                            .DepartmentName = dept.DepartmentName,
                            .FieldGroupID = di.InstrumentEntity.FieldGroupId}).ToList()
            End Using
        End Function

        ''' <summary>
        ''' The parties of the documents with their addresses (empty when a party has none), ordered by document, party
        ''' type and sort order.
        ''' </summary>
        Public Function GetNDRINPartiesForExport(documentIds As List(Of Integer)) As List(Of NDRINParty)
            Using context As New DocuProDataContext(_connectionString)
                ' Left join to the addresses: a party with several addresses gives one row per
                ' address, and a party with none gives one row with null address fields. Parties
                ' with a null DocumentId never pass the IN filter, and an empty list returns no
                ' rows.
                Return (From p In context.PartyEntities
                        From a In context.PartyAddressEntities.Where(Function(x) x.PartyId = p.PartyId).DefaultIfEmpty()
                        Where documentIds.Contains(p.DocumentId.Value)
                        Order By p.DocumentId, p.PartyType, p.SortOrder
                        Select New NDRINParty With {
                            .DocumentID = p.DocumentId.Value,
                            .PartyId = p.PartyId,
                            .PartyType = p.PartyType,
                            .PartyName = p.PartyName,
                            .SortOrder = p.SortOrder,
                            .AddressLine1 = a.AddressLine1,
                            .AddressLine2 = a.AddressLine2,
                            .City = a.City,
                            .State = a.State,
                            .ZipCode = a.ZipCode}).ToList()
            End Using
        End Function
#End Region

#Region "Read"
        ''' <summary>
        ''' Lists every source, ordered by name, with the return methods allowed for it.
        ''' </summary>
        Public Function GetSources() As List(Of DocumentSource)
            ' Both tables are read whole into memory and joined there. The links list is scanned
            ' once for each source.
            Using context As New DocuProDataContext(_connectionString)
                Dim links = context.SourceReturnMethodsEntities.ToList()
                ' A source with no links gets an empty AllowedReturnTypes list, not Nothing.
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
                ' A blank value (null, empty or whitespace) for book, page or vol/cert means that
                ' part is not checked.
                Dim noBook = String.IsNullOrWhiteSpace(criteria.Book), noPage = String.IsNullOrWhiteSpace(criteria.Page), noVolCert = String.IsNullOrWhiteSpace(criteria.VolCert)
                ' When any of the three is given, the document needs a single instrument, primary
                ' or not, that matches every given part at once. Book 12 with Page 40 needs one
                ' instrument holding both, not one with book 12 and another with page 40. With all
                ' three blank this test is skipped, so documents without instruments can match
                ' too.
                If Not (noBook AndAlso noPage AndAlso noVolCert) Then query = query.Where(Function(d) d.DocumentInstruments.Any(Function(di) (noBook OrElse di.Book = criteria.Book) AndAlso (noPage OrElse di.Page = criteria.Page) AndAlso (noVolCert OrElse di.VolCert = criteria.VolCert)))
                ' For Integer ids, FirstOrDefault yields 0 when nothing matches. When several
                ' documents match, the lowest id wins.
                Return query.OrderBy(Function(d) d.DocumentId).Select(Function(d) d.DocumentId).FirstOrDefault()
            End Using
        End Function
#End Region

    End Class
End Namespace
