Imports DocuProCommon.Criteria
Imports DocuProCommon.DocumentAPI
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The document jobs (DocumentDal, AssessorNumberDal, EventLogDal, PartyDal) on an in-memory store of their own,
''' through the DALs as the processors call them.
''' </summary>
Public Class DocumentDalTests

    ''' <summary>
    ''' A store id of its own, separate from the service fixture's. The fresh-store check below
    ''' shows that a different InstanceId gives an empty store.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DocumentDalTests"

    ''' <summary>
    ''' A shared constructor runs once, before the class is first used, so every test writes into
    ''' the same store. Each test therefore keeps to its own department ids and document numbers, so
    ''' its counts and searches do not pick up another test's rows.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString))
    End Sub

    ''' <summary>A document of the department with a primary instrument (book/page), saved the way the wizard saves one.</summary>
    Private Shared Function _AddDocument(number As String, departmentId As Integer, Optional recorded As Date? = Nothing, Optional book As String = "B1", Optional page As String = "P1",
                                         Optional instrumentId As Integer? = Nothing) As DocumentEntity
        ' The padded number is left-filled with zeros to 20 characters, so "99" becomes eighteen
        ' zeros then "99" and sorts before "100" padded the same way. The fixed creation time and
        ' the two pages are what the API search test reads back.
        Dim document As New DocumentEntity With {.DocumentNumber = number, .DocumentNumberPadded = number.PadLeft(20, "0"c), .DepartmentId = departmentId, .ReturnToSelectionName = "",
            .DateRecorded = recorded, .CreateDateTime = New Date(2026, 1, 2, 14, 5, 9), .Pages = 2}
        ' Book "B1" and page "P1" unless the caller gives others; the grid and extract tests
        ' expect "B1".
        document.DocumentInstruments.Add(New DocumentInstrumentEntity With {.IsPrimary = True, .Book = book, .Page = page, .InstrumentId = instrumentId})
        ' The DAL fills DocumentId while it saves the document, its instrument and the event log.
        Call New DocumentDal(ConnectionString).AddDocumentEntityWithRelatedEntities(document, New EventLogEntity With {.Title = "Document Created", .ItemType = ItemTypes.Document})
        Return document
    End Function

    ''' <summary>
    ''' Saves one entity and returns the first item of what TestStore.Add gives back, with its
    ''' generated keys filled in.
    ''' </summary>
    Private Shared Function _Add(Of T As Class)(entity As T) As T
        Return TestStore.Add(ConnectionString, entity)(0)
    End Function

    <Fact>
    Public Sub DocumentSavedWithRelatedRowsAndRead()
        Dim dal As New DocumentDal(ConnectionString)
        ' One row of each related kind, so the load below can count each collection as 1.
        Dim document As New DocumentEntity With {.DocumentNumber = "S-1", .DocumentNumberPadded = "S-1", .DepartmentId = 11, .ReturnToSelectionName = "", .Notes = "a note", .UCCDescription = "ucc", .Pages = 3}
        document.DocumentInstruments.Add(New DocumentInstrumentEntity With {.IsPrimary = True, .Book = "10", .Page = "20", .VolCert = "V"})
        document.Images.Add(New ImageEntity With {.PageNumber = 1, .Filename = "1.tif"})
        document.Legals.Add(New LegalEntity With {.Legal = "LOT 1", .SortOrder = 1})
        document.Parties.Add(New PartyEntity With {.PartyName = "SMITH", .PartyType = PartyTypes.Grantor, .SortOrder = 1})
        dal.AddDocumentEntityWithRelatedEntities(document, New EventLogEntity With {.Title = "Document Created", .ItemType = ItemTypes.Document})
        Assert.True(document.DocumentId > 0)

        ' The wizard's update path: the document loaded with its rows gets one more legal.
        Dim loaded = dal.GetDocumentEntity(document.DocumentId, True, True, True, True)
        Assert.Equal({1, 1, 1, 1}, {loaded.DocumentInstruments.Count, loaded.Legals.Count, loaded.Images.Count, loaded.Parties.Count})
        loaded.Legals.Add(New LegalEntity With {.Legal = "LOT 2", .SortOrder = 2})
        loaded.Notes = "changed"
        ' The same method updates a loaded document. There is still one document row, the new
        ' legal sits beside the old one, the image is kept and a second event log is written.
        dal.AddDocumentEntityWithRelatedEntities(loaded, New EventLogEntity With {.Title = "Document Updated", .ItemType = ItemTypes.Document})
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Equal(1, ctx.DocumentEntities.Count(Function(d) d.DocumentNumber = "S-1"))
            Assert.Equal(2, ctx.LegalEntities.Count(Function(l) l.DocumentId = document.DocumentId))
            Assert.Equal(1, ctx.ImageEntities.Count(Function(l) l.DocumentId = document.DocumentId))
            Assert.Equal(2, ctx.EventLogEntities.Count(Function(e) e.ItemId = document.DocumentId))
        End Using

        Assert.Equal(document.DocumentId, dal.GetDocumentIdByNumber("S-1"))
        Assert.Equal(document.DocumentId, dal.GetDocumentIdByNumberAndDepartment("S-1", 11))
        ' A number looked up in another department gives 0, not an error.
        Assert.Equal(0, dal.GetDocumentIdByNumberAndDepartment("S-1", 12))
        ' With True, the instrument is loaded with the document, and the VolCert "V" saved with it
        ' comes back.
        Assert.Equal("V", dal.GetDocumentEntityByNumber("S-1", 11, True).DocumentInstruments.Single().VolCert)
        Assert.Equal(1, dal.GetDocumentEntity(document.DocumentId, True).DocumentInstruments.Count)
        Assert.True(dal.DoesDocumentExist(document.DocumentId))
        Assert.True(dal.DoesDocumentExist("S-1", 11))
        ' Book "10" and page "20" match the primary instrument. With the page left empty there is
        ' no match, so an empty value does not act as a wildcard.
        Assert.True(dal.DoesDocumentExist("", "10", "20", ""))
        Assert.False(dal.DoesDocumentExist("", "10", "", ""))
        Assert.Equal(3, dal.GetPagesInDocument("S-1", 11))
        ' A number and department pair with no document gives -1.
        Assert.Equal(-1, dal.GetPagesInDocument("S-1", 12))
        Assert.Equal(11, dal.GetDepartmentID(document.DocumentId))
        Assert.Equal("changed", dal.GetDocumentNotes(document.DocumentId))
        Assert.Equal("S-1", dal.GetDocumentNumberForDocumentID(document.DocumentId))
        Assert.Equal("ucc", dal.GetUCCDescription(document.DocumentId))
        ' The primary instrument's page is still "20" from the first save; the update only added a
        ' legal.
        Assert.Equal("20", dal.GetPrimaryDocumentInstrumentEntity(document.DocumentId, False).Page)
        Assert.Contains(document.DocumentId, dal.GetAllDocumentIds())
        Assert.True(dal.IsDocumentNumberInUseForDepartment("S-1", 11))
    End Sub

    <Fact>
    Public Sub DocumentUpdatesAndRemoval()
        Dim dal As New DocumentDal(ConnectionString)
        Dim parent = _AddDocument("U-1", 21)
        Dim svq = _AddDocument("U-2", 21)
        Using ctx As New DocuProDataContext(ConnectionString)
            ' Source and ReleasedBy are set directly on the rows because the DAL calls below copy
            ' and clear them.
            ctx.DocumentEntities.Find(parent.DocumentId).Source = "BCD"
            ctx.DocumentEntities.Find(svq.DocumentId).ReleasedBy = "X"
            ctx.SaveChanges()
        End Using
        dal.UpdateFileNumber(parent.DocumentId, "F-9")
        dal.UpdateDocumentReturnToSelectionName(parent.DocumentId, "ACME")
        dal.UpdateLastModifiedDateToNow(parent.DocumentId)
        ' This call and the next both pass a modification id, and the saved LastModificationId is
        ' 8, the later one.
        dal.UpdateValidationDate(parent.DocumentId, New Date(2026, 3, 1), 7)
        dal.UpdateDateReturned(parent.DocumentId, New Date(2026, 3, 2), 8)
        ' Copies the parent's Source "BCD" onto the document numbered "U-2".
        dal.UpdateSVQSourceFromParentDocument(parent.DocumentId, "U-2")
        ' After the clear, ReleasedBy reads back as an empty string, not Nothing.
        dal.ClearReleasedByOnDocuments(New List(Of String) From {"U-2"})
        Dim saved = dal.GetDocument("U-1", 21)
        Assert.Equal({"F-9", "ACME"}, {saved.FileNumber, saved.ReturnToSelectionName})
        Assert.Equal(New Date(2026, 3, 1), saved.ValidatedDate.Value)
        Assert.Equal(New Date(2026, 3, 2), saved.DateReturned.Value)
        Assert.Equal(8, saved.LastModificationId)
        ' Five minutes of slack lets a slow run still pass.
        Assert.True(saved.LastModifiedDateTime > Now.AddMinutes(-5))
        Dim svqSaved = dal.GetDocument("U-2", 21)
        ' "U-2" now has the parent's Source, and its ReleasedBy has been cleared.
        Assert.Equal({"BCD", ""}, {svqSaved.Source, svqSaved.ReleasedBy})

        ' The nine-argument save: an update of the document and its instrument with a new grantor and event log.
        Dim instrument = dal.GetPrimaryDocumentInstrumentEntity(svq.DocumentId, False)
        instrument.Book = "B9"
        svqSaved.Notes = "updated"
        ' The notes, the changed book and the new party "G" are all saved by this one call, and
        ' "G" becomes the document's only party.
        dal.AddOrUpdateDocumentEntityWithRelatedEntities(svqSaved, New EventLogEntity With {.Title = "Updated"}, instrument, Nothing, New PartyEntity With {.PartyName = "G"}, Nothing, True, False, False)
        Assert.Equal("updated", dal.GetDocumentNotes(svq.DocumentId))
        Assert.Equal("B9", dal.GetPrimaryDocumentInstrumentEntity(svq.DocumentId, False).Book)
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Equal("G", ctx.PartyEntities.Single(Function(p) p.DocumentId = svq.DocumentId).PartyName)
        End Using

        ' A bare row with no department or instrument, added without the DAL, can still be removed
        ' by its id.
        Dim bare = _Add(New DocumentEntity With {.DocumentNumber = "U-3", .ReturnToSelectionName = ""})
        dal.RemoveDocument(bare.DocumentId)
        Assert.False(dal.DoesDocumentExist(bare.DocumentId))
    End Sub

    <Fact>
    Public Sub DocumentSearches()
        Dim dal As New DocumentDal(ConnectionString)
        ' Two documents in department 31, recorded a day apart, and one in department 32 recorded
        ' later. The second uses book "7" and page "8".
        Dim first = _AddDocument("99", 31, New Date(2026, 2, 1))
        Dim second = _AddDocument("100", 31, New Date(2026, 2, 3), "7", "8")
        _AddDocument("101", 32, New Date(2026, 2, 5))

        Dim criteria As New DocumentSearchCriteria(Of MinimalDocumentSearchResult) With {.DepartmentFilters = New List(Of Integer) From {31}, .RecordedDateBeginFilter = New Date(2026, 2, 2)}
        ' The department filter drops "101" and the begin date drops "99", recorded the day
        ' before, which leaves "100".
        Assert.Equal({"100"}, dal.GetDocumentIdsWithNumbers(criteria).Select(Function(d) d.DocumentNumber).ToArray())

        ' "99" sorts before "100" once padded; a department filter keeps to that department.
        Assert.Equal(first.DocumentId, dal.GetPreviousDocumentIdByDocumentNumber(New PreviousDocumentCriteria With {.CurrentDocumentNumber = "100", .DepartmentId = 31}))
        ' With a record time before both documents, no earlier document qualifies, so the result
        ' is 0.
        Assert.Equal(0, dal.GetPreviousDocumentIdByDocumentNumber(New PreviousDocumentCriteria With {.CurrentDocumentNumber = "100", .DepartmentId = 31, .RecordDateTime = New Date(2026, 1, 1)}))
        ' Ids come back in number order, "99" before "100".
        Assert.Equal({first.DocumentId, second.DocumentId}, dal.GetDocumentIdNumberRecordDateForDepartment(31).Select(Function(d) d.DocumentID).ToArray())

        Dim wizard As New DataIntegrationWizardDocumentCriteria With {.DepartmentId = 31, .DocumentNumber = "100", .Book = "7", .Page = "8"}
        Assert.Equal(second.DocumentId, dal.GetDocumentIdForDataIntegrationWizard(wizard))
        wizard.Page = "9"
        Assert.Equal(0, dal.GetDocumentIdForDataIntegrationWizard(wizard))
        ' The book of one instrument and the page of another do not match.
        _Add(New DocumentInstrumentEntity With {.DocumentId = second.DocumentId, .Book = "5", .Page = "6"})
        ' After a second instrument with book "5" and page "6" is added to the same document, book
        ' "7" with page "6" takes its book from one instrument and its page from the other, and
        ' gives 0.
        wizard.Page = "6"
        Assert.Equal(0, dal.GetDocumentIdForDataIntegrationWizard(wizard))

        ' The range starts the day after the first document was recorded, so that document must
        ' not appear.
        Dim dates = dal.GetDocumentsByDateDepartment(New Date(2026, 2, 2), New Date(2026, 2, 28), New List(Of Integer))
        Assert.DoesNotContain(dates, Function(d) d.RecordDateTime = New Date(2026, 2, 1))
        ' Only an upper bound is checked because other tests add earlier documents to the shared
        ' store.
        Assert.True(dal.GetEarliestDocumentRecordedDate() <= New Date(2026, 2, 1))
        ' A store without recorded documents, such as a fresh install, gives today.
        Const freshStore As String = "Data Source=in-process;IsTransient=false;InstanceId=DocumentDalTests-fresh"
        TestStore.Create(New DocuProDataContext(freshStore))
        ' This new store has no recorded documents, so the earliest date falls back to today.
        Assert.Equal(Date.Today, New DocumentDal(freshStore).GetEarliestDocumentRecordedDate())
        Assert.Contains(dal.GetRecordingYearsForSelection(), Function(y) y.Value = 2026)
    End Sub

    <Fact>
    Public Sub DocumentsGrid()
        Dim dal As New DocumentDal(ConnectionString)
        Dim user = _Add(New UserEntity With {.UserName = "indexer"})
        Dim document = _AddDocument("G-1", 41)
        ' The row's IndexedBy is read from this record-conveyed event log by "indexer".
        _Add(New EventLogEntity With {.ItemId = document.DocumentId, .UserId = user.UserId, .WorkflowTaskId = WorkflowTaskKeys.RecordConveyed, .EntryDateTime = Now})
        ' B-2 has the lower Sort, yet the row shows "A-1", while Parcels holds both numbers.
        _Add(New AssessorNumberEntity With {.DocumentId = document.DocumentId, .AssessorNumber1 = "B-2", .Sort = 1})
        _Add(New AssessorNumberEntity With {.DocumentId = document.DocumentId, .AssessorNumber1 = "A-1", .Sort = 2})
        _Add(New PartyEntity With {.DocumentId = document.DocumentId, .PartyName = "JONES", .PartyType = PartyTypes.Grantee})
        _Add(New LegalEntity With {.DocumentId = document.DocumentId, .Legal = "LOT 5", .SortOrder = 1})

        ' More than 1000 ids run in batches; the caller's list keeps its ids.
        Dim ids = Enumerable.Range(document.DocumentId - 1200, 1200).Concat({document.DocumentId}).ToList()
        ' The list is 1200 ids just below the document's own plus the document itself, 1201 in
        ' all, most matching no document.
        Dim criteria As New DocumentSearchCriteria(Of DocumentsGridDocumentQueryableItem) With {.DocumentIdsFilter = ids}
        ' The row for this document is picked out of the batched results.
        Dim row = dal.GetDocumentsForDocumentGrids(criteria).Single(Function(d) d.DocumentId = document.DocumentId)
        ' Splitting the ids into batches must leave the caller's list the same length.
        Assert.Equal(1201, ids.Count)
        ' "B1" is the book the helper gives the primary instrument.
        Assert.Equal({"indexer", "A-1", "B1"}, {row.IndexedBy, row.AssessorNumber, row.Book})
        Assert.Equal(2, row.Parcels.Count)
        Assert.Equal("JONES", row.Parties.Single().PartyName)
        Assert.Equal("LOT 5", row.Legals.Single().Legal)
    End Sub

    <Fact>
    Public Sub DocumentImages()
        Dim dal As New DocumentDal(ConnectionString)
        Dim privateType = _Add(New ImageTypeEntity With {.Name = "PRIVATE", .IsPrivate = True})
        Dim publicType = _Add(New ImageTypeEntity With {.Name = "Extra", .IsPrivate = False})
        Dim document = _AddDocument("I-1", 51)
        Dim other = _AddDocument("I-2", 51)
        ' Page 2 has the private type, and page 1, added after it, has the public one. The other
        ' document has only a private image.
        Dim page2 = _Add(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 2, .ImageTypeId = privateType.ImageTypeId, .RelativePath = "2026", .Filename = "2.tif"})
        _Add(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 1, .ImageTypeId = publicType.ImageTypeId, .RelativePath = "2026", .Filename = "1.tif"})
        _Add(New ImageEntity With {.DocumentId = other.DocumentId, .PageNumber = 1, .ImageTypeId = privateType.ImageTypeId, .Filename = "o.tif"})
        Dim ids As New List(Of Integer) From {document.DocumentId}

        Dim all = dal.GetDocumentImagesForDocuments(New GetDocumentImagesCriteria With {.DocumentIds = ids, .ResourcePath = "R", .IncludePrivateImages = True})
        ' Images come back by page number, not in the order they were added.
        Assert.Equal({1, 2}, all.Select(Function(i) i.PageNumber).ToArray())
        Assert.Equal({False, True}, all.Select(Function(i) i.IsPrivate).ToArray())
        ' The path joins ResourcePath, "Images", RelativePath and Filename with backslashes: "R",
        ' "2026" and "1.tif" give "R\Images\2026\1.tif".
        Assert.Equal("R\Images\2026\1.tif", all(0).ImagePath)
        ' Leaving private images out drops page 2 and leaves one image.
        Assert.Single(dal.GetDocumentImagesForDocuments(New GetDocumentImagesCriteria With {.DocumentIds = ids, .IncludePrivateImages = False}))
        ' A page filter of 2 keeps only page 2, which passes because private images are included.
        Assert.Equal(2, dal.GetDocumentImagesForDocuments(New GetDocumentImagesCriteria With {.DocumentIds = ids, .IncludePrivateImages = True, .PageFilter = New List(Of Integer) From {2}}).Single().PageNumber)
        ' The totals follow the same rule: two images with private ones counted, one without.
        Assert.Equal(2, dal.GetTotalImageCountForDocuments(ids, True))
        Assert.Equal(1, dal.GetTotalImageCountForDocuments(ids, False))
        ' Of the document's two images, only the public "1.tif" comes back.
        Assert.Equal("1.tif", dal.GetImagesForDocument(document.DocumentId).Single().Filename)
        Assert.True(dal.DoDocumentsContainAnyPrivateImages(ids))
        ' One public image means this document does not hold only private images, while the other
        ' document does.
        Assert.False(dal.DoDocumentsContainOnlyPrivateImages(ids))
        Assert.True(dal.DoDocumentsContainOnlyPrivateImages(New List(Of Integer) From {other.DocumentId}))
        Assert.Equal(document.DocumentId, dal.GetDocumentIDFromImageID(page2.ImageId))
        Assert.True(dal.DoesPageExist(document.DocumentId, 2))
        Assert.False(dal.DoesPageExist(document.DocumentId, 3))
        ' The non-private type added here is among the extra image type ids.
        Assert.Contains(publicType.ImageTypeId, dal.GetExtraImageTypeIds())
    End Sub

    <Fact>
    Public Sub BookTypes()
        Dim dal As New DocumentDal(ConnectionString)
        Dim bookType As New BookType With {.TypeName = "Deeds", .CurrentBookName = "1", .MaxAvailablePages = 500, .NextAvailablePage = 1, .IncrementType = 1, .AutoBook = True}
        ' AddBookType returns the new id, which UpdateBookType and DeleteBookType then use.
        bookType.BookTypeID = dal.AddBookType(bookType)
        bookType.TypeName = "Deeds 2"
        bookType.NextAvailablePage = 42
        dal.UpdateBookType(bookType)
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim saved = ctx.BookTypeEntities.Find(bookType.BookTypeID)
            Assert.Equal("Deeds 2", saved.TypeName)
            Assert.Equal(42, saved.NextAvailablePage)
            ' MaxAvailablePages is stored as MaxPagesPerBook and is unchanged by the update.
            Assert.Equal(500, saved.MaxPagesPerBook)
        End Using
        dal.DeleteBookType(bookType.BookTypeID)
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Null(ctx.BookTypeEntities.Find(bookType.BookTypeID))
        End Using
    End Sub

    <Fact>
    Public Sub SourcesAndReturnMethods()
        Dim dal As New DocumentDal(ConnectionString)
        Dim mail As New DocumentReturnMethod With {.ReturnMethodName = "MAIL"}
        Dim pickup As New DocumentReturnMethod With {.ReturnMethodName = "PICKUP"}
        dal.AddReturnMethod(mail)
        dal.AddReturnMethod(pickup)
        Dim paper As New DocumentSource With {.SourceName = "PAPER", .DefaultReturnMethodID = mail.ReturnMethodID}
        dal.AddSource(paper)
        ' PICKUP and COURIER become the source's allowed return methods; MAIL is only its default.
        dal.AddSourceReturnMethodRecord(paper.SourceID, pickup.ReturnMethodID)
        Dim courier As New DocumentReturnMethod With {.ReturnMethodName = "COURIER"}
        dal.AddReturnMethod(courier)
        dal.AddSourceReturnMethodRecord(paper.SourceID, courier.ReturnMethodID)

        ' Ordering by "is this PICKUP" puts False before True, so COURIER comes first and PICKUP
        ' second, whatever order the store returns them in.
        Assert.Equal({courier.ReturnMethodID, pickup.ReturnMethodID}, dal.GetSources().Single(Function(s) s.SourceID = paper.SourceID).AllowedReturnTypes.OrderBy(Function(id) id = pickup.ReturnMethodID).ToArray())
        ' Sorted by name.
        Assert.Equal({"COURIER", "PICKUP"}, dal.GetReturnMethodsForSelection(paper.SourceID).Select(Function(r) r.DisplayText).ToArray())
        ' With no source given, every return method is listed.
        Assert.Equal({"COURIER", "MAIL", "PICKUP"}, dal.GetReturnMethodsForSelection(Nothing).Select(Function(r) r.DisplayText).ToArray())
        Assert.Equal({"COURIER", "MAIL", "PICKUP"}, dal.GetReturnMethods().Select(Function(r) r.ReturnMethodName).ToArray())
        Assert.Contains(dal.GetSourcesForSelection(), Function(s) s.DisplayText = "PAPER")
        Assert.Equal({"MAIL", "PAPER"}, {dal.GetReturnMethodName(mail.ReturnMethodID), dal.GetSourceName(paper.SourceID)})
        ' The second argument is an id to leave out of the check. 0 leaves none out, so the name
        ' is in use; the source's own id leaves the source itself out, as when renaming it.
        Assert.True(dal.IsDocumentSourceNameUsed("PAPER", 0))
        Assert.False(dal.IsDocumentSourceNameUsed("PAPER", paper.SourceID))
        Assert.True(dal.IsDocumentReturnMethodNameUsed("MAIL", 0))

        paper.SourceName = "PAPER 2"
        dal.UpdateSource(paper)
        mail.ReturnMethodName = "MAIL 2"
        dal.UpdateReturnMethod(mail)
        ' Every source whose default is MAIL has that default cleared, which the Null check below
        ' reads.
        dal.ClearDefaultReturnMethodIDOnSource(mail.ReturnMethodID)
        Dim saved = dal.GetSources().Single(Function(s) s.SourceID = paper.SourceID)
        Assert.Equal("PAPER 2", saved.SourceName)
        Assert.Null(saved.DefaultReturnMethodID)
        Assert.Equal("MAIL 2", dal.GetReturnMethodName(mail.ReturnMethodID))
        dal.DeleteReturnMethod(mail.ReturnMethodID)
        dal.DeleteSource(paper.SourceID)
        ' After deletion, the name lookups give Nothing rather than throwing.
        Assert.Null(dal.GetReturnMethodName(mail.ReturnMethodID))
        Assert.Null(dal.GetSourceName(paper.SourceID))
    End Sub

    <Fact>
    Public Sub ResyncStampsDocumentsAndImages()
        Dim dal As New DocumentDal(ConnectionString)
        ' Two documents recorded the same day in the same department differ only by book, and only
        ' "RB" matches the criteria.
        Dim document = _AddDocument("R-1", 61, New Date(2025, 5, 5), "RB")
        _AddDocument("R-2", 61, New Date(2025, 5, 5), "OTHER")
        _Add(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 1})
        Dim criteria As New DocumentResyncCriteria With {.StartDateRecorded = New Date(2025, 5, 5), .DepartmentIds = New List(Of Integer) From {61}, .Book = "RB", .IncludeImages = True, .CountOnly = True}
        ' With CountOnly set, the call returns the matching documents and images but stamps
        ' nothing, so ModifiedDate stays Nothing.
        Dim counted = dal.ResetModifiedDate(criteria)
        Assert.Equal({document.DocumentId}, counted.Documents.Select(Function(d) d.DocumentId).ToArray())
        Assert.Single(counted.Images)
        Assert.Null(dal.GetDocument("R-1", 61).ModifiedDate)
        Assert.Single(dal.GetDocumentsForResync(criteria))

        criteria.CountOnly = False
        ' The same criteria without CountOnly stamp ModifiedDate on the matching document and its
        ' image, and leave the other book's document alone.
        dal.ResetModifiedDate(criteria)
        Assert.NotNull(dal.GetDocument("R-1", 61).ModifiedDate)
        Assert.Null(dal.GetDocument("R-2", 61).ModifiedDate)
        Assert.NotNull(dal.GetImagesForDocument(document.DocumentId).Count >= 0)
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.NotNull(ctx.ImageEntities.Single(Function(i) i.DocumentId = document.DocumentId).ModifiedDate)
        End Using
    End Sub

    <Fact>
    Public Sub CheckoutReceiptPrintQueueAndPT55Checks()
        Dim dal As New DocumentDal(ConnectionString)
        Dim user = _Add(New UserEntity With {.UserName = "clerk"})
        Dim document = _AddDocument("C-1", 71, Now)
        ' A checkout by this user from "app" on WS1, expiring an hour ahead and not checked in.
        _Add(New DocumentCheckoutEntity With {.DocumentID = document.DocumentId, .UserID = user.UserId, .ApplicationId = "app", .Workstation = "WS1", .ExpiresOn = Now.AddHours(1), .CheckedIn = False})
        Dim criteria As New DocumentCheckoutCriteria With {.DocumentId = document.DocumentId, .IgnoreSelfCheckout = True, .ApplicationId = "app", .UserId = user.UserId, .MachineName = "WS1"}
        ' With IgnoreSelfCheckout and the same user, application and machine, the user's own
        ' checkout is not counted.
        Assert.False(dal.IsDocumentCheckedOut(criteria))
        criteria.MachineName = "WS2"
        ' The same user on another machine does count, so the document is reported checked out.
        Assert.True(dal.IsDocumentCheckedOut(criteria))

        Dim receipt = _Add(New ReceiptEntity With {.ReceiptNumber = "1"})
        _Add(New ReceiptItemEntity With {.ReceiptId = receipt.ReceiptId, .DocumentId = document.DocumentId})
        Assert.True(dal.IsDocumentAssociatedWithReceipt(document.DocumentId))
        Assert.False(dal.IsDocumentInPublicPrintQueue(document.DocumentId))
        Dim queue = _Add(New PrintQueueEntity With {.Workstation = "WS1"})
        _Add(New PrintQueueItemEntity With {.DocumentID = document.DocumentId, .PrintQueueID = queue.PrintQueueID})
        Assert.True(dal.IsDocumentInPublicPrintQueue(document.DocumentId))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The document's ReceiptId must point at the receipt before the receipt-wide queue
            ' check can reach it.
            ctx.DocumentEntities.Find(document.DocumentId).ReceiptId = receipt.ReceiptId
            ctx.SaveChanges()
        End Using
        ' The receipt reaches the print queue through the document whose ReceiptId was just set.
        Assert.True(dal.IsAnyReceiptDocumentInPublicPrintQueue(receipt.ReceiptId))

        _Add(New Pt55Entity With {.DocId = document.DocumentId, .SeqNumber = "S55"})
        ' The second argument is a document id to leave out: with 0 the number is in use, while
        ' with the owning document's id it is not.
        Assert.True(dal.IsPT55SequenceNumberUsed("S55", 0))
        Assert.False(dal.IsPT55SequenceNumberUsed("S55", document.DocumentId))
    End Sub

    <Fact>
    Public Sub DocumentApiSearchMapsDocumentSets()
        Dim dal As New DocumentDal(ConnectionString)
        ' The instrument's code "WD" becomes both the document type and the part after "type=" in
        ' the mime type.
        Dim instrument = _Add(New InstrumentEntity With {.Name = "DEED", .Code = "WD"})
        Dim document = _AddDocument("A-1", 81, New Date(2026, 4, 1), "12", "34", instrument.InstrumentId)
        ' Recorded the same day but never given a validated date, so it is left out until
        ' ShowNonValidatedDocuments is set.
        Dim unvalidated = _AddDocument("A-2", 81, New Date(2026, 4, 1), instrumentId:=instrument.InstrumentId)
        Using ctx As New DocuProDataContext(ConnectionString)
            ' Only the first document gets a validated date, a receipt with a 25 charge, a
            ' grantor, a grantee and a legal.
            ctx.DocumentEntities.Find(document.DocumentId).ValidatedDate = Now
            Dim receipt = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "A"})
            ctx.SaveChanges()
            ctx.DocumentEntities.Find(document.DocumentId).ReceiptId = receipt.ReceiptId
            ctx.ReceiptItemEntities.Add(New ReceiptItemEntity With {.ReceiptId = receipt.ReceiptId, .DocumentId = document.DocumentId, .ChargeTotal = 25D})
            ctx.PartyEntities.Add(New PartyEntity With {.DocumentId = document.DocumentId, .PartyName = "SELLER", .PartyType = PartyTypes.Grantor, .SortOrder = 1})
            ctx.PartyEntities.Add(New PartyEntity With {.DocumentId = document.DocumentId, .PartyName = "BUYER", .PartyType = PartyTypes.Grantee, .SortOrder = 1})
            ctx.LegalEntities.Add(New LegalEntity With {.DocumentId = document.DocumentId, .Legal = "LOT 9", .SortOrder = 1})
            ctx.SaveChanges()
        End Using

        Dim criteria As New DocumentSearchCriteria(Of DocumentAPISearchResultItem) With {.DepartmentFilters = New List(Of Integer) From {81}}
        Dim result = dal.GetDocumentsForAPISearch(criteria)
        Dim doc = result.DocumentSet.Document.Single()
        Assert.Equal({CStr(document.DocumentId), "A-1", "WD", "application/iDoc; type=WD", "Public"}, {doc.documentid, doc.documenttitle, doc.documenttype, doc.mimetype, doc.code})
        ' createdate is the helper's fixed creation time written with this format string.
        Assert.Equal(New Date(2026, 1, 2, 14, 5, 9).ToString("ddd d MMM hh:mm:ss tt yyyy"), doc.createdate)
        ' Only the validated document's id is listed as validated.
        Assert.Equal({document.DocumentId}, result.ValidatedDocumentIds.ToArray())
        ' Looks up a data field by name on whatever doc holds at the time of the call. VB lambdas
        ' capture the variable, so after doc is reassigned below, the same lambda reads the new
        ' document.
        Dim field = Function(name As String) doc.datafields.Single(Function(f) f.name = name).Value
        ' With no doc fees the recording fee is the whole charge.
        Assert.Equal({"25", "0"}, {CDec(field("RecordingFee")).ToString("0"), CDec(field("DocumentFee")).ToString("0")})
        ' BookPage joins book and page with "|", ReceptionNumber is the document number, and Pages
        ' is the helper's 2.
        Assert.Equal({"SELLER", "BUYER", "12|34", "LOT 9", "A-1", "2"}, {field("Grantor"), field("Grantee"), field("BookPage"), field("Legal"), field("ReceptionNumber"), field("Pages")})

        ' A "doc" fee moves out of the recording fee into the document fee.
        Using ctx As New DocuProDataContext(ConnectionString)
            ' A fee item whose LabelCode is "doc", charged 10 on this document.
            Dim fee = ctx.FeeItemEntities.Add(New FeeItemEntity With {.LabelCode = "doc", .Name = "Doc fee"})
            ctx.SaveChanges()
            ctx.TransactionEntities.Add(New TransactionEntity With {.DocumentId = document.DocumentId, .FeeItemId = fee.FeeItemId, .Amount = 10D})
            ctx.SaveChanges()
        End Using
        criteria.ShowNonValidatedDocuments = True
        result = dal.GetDocumentsForAPISearch(criteria)
        ' With non-validated documents shown, both A-1 and A-2 come back.
        Assert.Equal(2, result.DocumentSet.Document.Count)
        doc = result.DocumentSet.Document.Single(Function(d) d.documenttitle = "A-1")
        ' The 10 doc fee is taken from the 25 charge: the recording fee is 25 − 10 = 15 and the
        ' document fee is 10.
        Assert.Equal({"15", "10"}, {CDec(field("RecordingFee")).ToString("0"), CDec(field("DocumentFee")).ToString("0")})
        ' One create date per returned document, now two.
        Assert.Equal(2, result.DocumentCreateDates.Count)
    End Sub

    <Fact>
    Public Sub ExportExtractCountsAndRecordingVolumeChart()
        Dim dal As New DocumentDal(ConnectionString)
        Dim department = _Add(New DepartmentEntity With {.DepartmentName = "Recording"})
        Dim bookType = _Add(New BookTypeEntity With {.TypeName = "Official"})
        Dim instrument = _Add(New InstrumentEntity With {.Name = "MORTGAGE", .BookTypeId = bookType.BookTypeId, .Restricted = True})
        Dim vendor = _Add(New EVendorEntity With {.VendorName = "Vendor A"})
        ' E-1 and E-2 are recorded at 9:30 and 10:15 on the first day, E-3 on the second and E-4
        ' on the third. Only E-1 has an instrument, which is restricted and belongs to the
        ' "Official" book type.
        Dim paper = _AddDocument("E-1", department.DepartmentId, New Date(2026, 6, 1, 9, 30, 0), instrumentId:=instrument.InstrumentId)
        Dim electronic = _AddDocument("E-2", department.DepartmentId, New Date(2026, 6, 1, 10, 15, 0))
        _AddDocument("E-3", department.DepartmentId, New Date(2026, 6, 2, 9, 0, 0))
        _AddDocument("E-4", department.DepartmentId, New Date(2026, 6, 3, 9, 0, 0))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' E-2 is the electronic one, sent through the vendor; every other document in the
            ' department is paper.
            For Each saved In ctx.DocumentEntities.Where(Function(d) d.DepartmentId = department.DepartmentId).ToList()
                saved.Source = If(saved.DocumentId = electronic.DocumentId, "ERECORDING", "PAPER")
            Next
            ctx.DocumentEntities.Find(electronic.DocumentId).IsERecorded = True
            ctx.DocumentEntities.Find(electronic.DocumentId).EVendorId = vendor.EVendorID
            ' Only E-1's grantor gets an address, which the NDRIN party export returns.
            Dim owner = ctx.PartyEntities.Add(New PartyEntity With {.DocumentId = paper.DocumentId, .PartyName = "OWNER", .PartyType = PartyTypes.Grantor})
            ctx.SaveChanges()
            ctx.PartyAddressEntities.Add(New PartyAddressEntity With {.PartyId = owner.PartyId, .City = "BISMARCK"})
            ctx.SaveChanges()
        End Using
        ' The recorded count below, over the first and second day, gives 3: E-1, E-2 and E-3, the
        ' last recorded at 9:00 on the end day. E-4 falls outside.
        Dim departments As New List(Of Integer) From {department.DepartmentId}

        ' The end day counts whole.
        Assert.Equal(3, dal.GetDocumentsRecordedCount(New DocumentsRecordedCriteria With {.DepartmentIds = departments, .StartDate = New Date(2026, 6, 1), .EndDate = New Date(2026, 6, 2)}))
        ' An end date of the first day still keeps both documents recorded later that day, in id
        ' order.
        Assert.Equal({paper.DocumentId, electronic.DocumentId}, dal.GetDocumentIds(New GetDocumentIdsCriteria With {.DepartmentIds = departments, .EndRecordDate = New Date(2026, 6, 1)}).ToArray())
        Dim extract = dal.GetDocumentForExtract(paper.DocumentId)
        ' The extract takes the department and instrument names from their rows and the book from
        ' the primary instrument.
        Assert.Equal({"E-1", "Recording", "MORTGAGE", "B1"}, {extract.DocumentNumber, extract.DepartmentName, extract.InstrumentName, extract.Book})
        ' An id with no document gives Nothing.
        Assert.Null(dal.GetDocumentForExtract(-1))

        Dim exported = dal.GetDocumentsForExport(New DocumentExportCriteria With {.DocumentIds = New List(Of Integer) From {paper.DocumentId, electronic.DocumentId}})
        Assert.Equal({"E-1", "E-2"}, exported.Select(Function(e) e.DocumentNumber).ToArray())
        ' The book type name is reached through the instrument's BookTypeId.
        Assert.Equal({"Official", "Recording", "MORTGAGE"}, {exported(0).BookTypeName, exported(0).DepartmentName, exported(0).InstrumentName})
        Assert.True(exported(0).IsRestricted)
        ' E-2 has no instrument, so its instrument name is Nothing.
        Assert.Null(exported(1).InstrumentName)
        ' Only the party with an address comes back, together with its city.
        Dim party = dal.GetNDRINPartiesForExport(New List(Of Integer) From {paper.DocumentId, electronic.DocumentId}).Single()
        Assert.Equal({"OWNER", "BISMARCK"}, {party.PartyName, party.City})

        Dim points = dal.GetRecordingVolumeBySourceChartData(New RecordingVolumeBySourceCriteria With {.DepartmentIds = departments, .StartDate = New Date(2026, 6, 1), .EndDate = New Date(2026, 6, 2)})
        ' Points are per day and source: the first day gives one ERECORDING point and one PAPER
        ' point, and the second day one PAPER point. E-4, on the third day, lies outside the
        ' range.
        Assert.Equal({"ERECORDING 1", "PAPER 1", "PAPER 1"}, points.Select(Function(p) p.Source & " " & p.Value).ToArray())
        ' Only the e-recording point carries a vendor breakdown.
        Assert.Equal("Vendor A", points(0).eRecordingVendorBreakdown.Single().VendorName)
        Assert.Empty(points(1).eRecordingVendorBreakdown)
        Dim hourly = dal.GetRecordingVolumeBySourceChartData(New RecordingVolumeBySourceCriteria With {.DepartmentIds = departments, .StartDate = New Date(2026, 6, 1), .EndDate = New Date(2026, 6, 1), .IsHourly = True})
        ' Hourly points start on the hour, so 9:30 falls in the 9:00 bucket and 10:15 in the 10:00
        ' bucket.
        Assert.Equal({New Date(2026, 6, 1, 9, 0, 0), New Date(2026, 6, 1, 10, 0, 0)}, hourly.Select(Function(p) p.Argument).ToArray())
    End Sub

    <Fact>
    Public Sub AssessorNumbers()
        Dim dal As New AssessorNumberDal(ConnectionString)
        Dim first = _AddDocument("N-1", 91)
        Dim second = _AddDocument("N-2", 91)
        ' The first document holds "P-1" and a blank number; the second document also holds "P-1".
        Dim parcel = _Add(New AssessorNumberEntity With {.DocumentId = first.DocumentId, .AssessorNumber1 = "P-1", .Sort = 1})
        _Add(New AssessorNumberEntity With {.DocumentId = first.DocumentId, .AssessorNumber1 = "", .Sort = 2})
        _Add(New AssessorNumberEntity With {.DocumentId = second.DocumentId, .AssessorNumber1 = "P-1", .Sort = 1})
        ' The id returned is the row whose number and document both match; the second document's
        ' "P-1" is a different row.
        Assert.Equal(parcel.AssessorId, dal.GetAssessorNumberID("P-1", first.DocumentId))
        Dim ids As New List(Of Integer) From {first.DocumentId, second.DocumentId}
        ' With duplicates included, all three rows come back; leaving out blank numbers drops the
        ' blank row and leaves 2.
        Assert.Equal(3, dal.GetAssessorNumbersByDocumentId(New AssessorNumberCriteria With {.DocumentIDFilters = ids, .IncludeDuplicates = True}).Count)
        Assert.Equal(2, dal.GetAssessorNumbersByDocumentId(New AssessorNumberCriteria With {.DocumentIDFilters = ids, .IncludeDuplicates = True, .FilterOutBlankAssessorNumber1Records = True}).Count)
        ' Without IncludeDuplicates, the "P-1" held by both documents comes back once.
        Assert.Equal({"P-1"}, dal.GetAssessorNumbersByDocumentId(New AssessorNumberCriteria With {.DocumentIDFilters = ids, .FilterOutBlankAssessorNumber1Records = True}).Select(Function(a) a.Number).ToArray())
    End Sub

    <Fact>
    Public Sub EventLogWrites()
        Dim dal As New EventLogDal(ConnectionString)
        Dim user = _Add(New UserEntity With {.UserName = "recorder"})
        ' Two export entries for the same license item; the later event time is the one returned
        ' as the last export.
        dal.AddEventLogEntity(New EventLogEntity With {.ItemId = 5001, .ItemType = ItemTypes.MarriageLicense, .Title = "License Exported", .EventDateTime = New Date(2026, 1, 1)})
        dal.AddEventLogEntities(New List(Of EventLogEntity) From {
            New EventLogEntity With {.ItemId = 5001, .ItemType = ItemTypes.MarriageLicense, .Title = "License Exported again", .EventDateTime = New Date(2026, 2, 1)},
            New EventLogEntity With {.ItemId = 5002, .UserId = user.UserId, .WorkflowTaskId = WorkflowTaskKeys.RecordConveyed, .EntryDateTime = Now}})
        Assert.Equal(New Date(2026, 2, 1), dal.GetLastExportDateForMarriageLicense(5001).Value)
        ' Item 5002 has only a workflow entry and no license export, so the result is Nothing.
        Assert.Null(dal.GetLastExportDateForMarriageLicense(5002))
        ' The indexed-by name comes from the record-conveyed entry joined to its user; item 5001's
        ' entries have no such task.
        Assert.Equal("recorder", dal.GetEventLogsIndexedByRecordsForDocumentIds(New List(Of Integer) From {5001, 5002}, WorkflowTaskKeys.RecordConveyed).Single().IndexedByUsername)
    End Sub

    <Fact>
    Public Sub Parties()
        Dim dal As New PartyDal(ConnectionString)
        Dim document = _AddDocument("P-1", 95)
        Dim grantee As New PartyEntity With {.DocumentId = document.DocumentId, .PartyName = "B", .PartyType = PartyTypes.Grantee, .SortOrder = 1}
        dal.AddPartyEntity(grantee)
        ' Grantor "A" and grantee "B" both have SortOrder 1.
        dal.AddPartyEntity(New PartyEntity With {.DocumentId = document.DocumentId, .PartyName = "A", .PartyType = PartyTypes.Grantor, .SortOrder = 1})
        grantee.PartyName = "B2"
        dal.UpdateParty(grantee)
        ' The grantor comes before the grantee, and the renamed grantee shows the update was
        ' saved.
        Assert.Equal({"A", "B2"}, dal.GetPartiesByDocumentIdRange(document.DocumentId, document.DocumentId).Select(Function(p) p.PartyName).ToArray())
        Assert.Equal({"A", "B2"}, dal.GetPartiesByDocumentIdForDocumentsGridDetailItem(New List(Of Integer) From {document.DocumentId}).Select(Function(p) p.PartyName).ToArray())
        dal.AddPartyEntity(New PartyEntity With {.DocumentId = document.DocumentId, .PartyName = "C", .PartyType = PartyTypes.Grantee, .SortOrder = 2})
        Dim criteria As New PartyCriteria With {.DocumentIds = New List(Of Integer) From {document.DocumentId}, .PartyType = PartyTypes.Grantee}
        Assert.Equal({"B2", "C"}, dal.GetPartiesByDocumentId(criteria).Select(Function(p) p.PartyName).ToArray())
        ' Excluding primary parties drops "B2", the grantee with SortOrder 1, and keeps "C", with
        ' SortOrder 2.
        criteria.ExcludePrimary = True
        Assert.Equal({"C"}, dal.GetPartiesByDocumentId(criteria).Select(Function(p) p.PartyName).ToArray())
        criteria.ExcludePrimary = False
        ' OnlyPrimary with no party type returns the SortOrder 1 party of each type, "A" then
        ' "B2".
        criteria.OnlyPrimary = True
        criteria.PartyType = Nothing
        Assert.Equal({"A", "B2"}, dal.GetPartiesByDocumentId(criteria).Select(Function(p) p.PartyName).ToArray())
    End Sub

End Class
