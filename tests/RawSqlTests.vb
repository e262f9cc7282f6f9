Imports System.Data.Entity
Imports DocuProCommon.Entities
Imports DocuProCommon.Entities.DocuproAuditing
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit
Imports IDoc = DocuProCommon.Entities.iDocCounty

''' <summary>
''' The raw SQL the DALs send gets its SQL Server effect on the in-memory store through the stand-in
''' stubs/SqlServerOnEffort that tests/App.config registers, each job through its DAL.
''' </summary>
Public Class RawSqlTests

    ''' <summary>
    ''' Each constant names its own store by InstanceId (the main, auditing and iDoc County stores).
    ''' Every context and DAL built from the same string reaches the same data, which is how rows
    ''' saved in one Using block are read back by a DAL and then by another context.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=RawSqlTests"
    Private Const AuditingConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=RawSqlTestsAuditing"
    Private Const IDocConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=RawSqlTestsIDoc"

    ''' <summary>
    ''' Runs once, before the first test of the class touches a store. Each context's schema is
    ''' created if absent and the context is then disposed, so every test opens fresh contexts on a
    ''' ready schema.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString), New DocuproAuditingDataContext(AuditingConnectionString), New iDocCountyDataContext(IDocConnectionString))
    End Sub

    ''' <summary>Adds the rows to the store and returns them with their new ids.</summary>
    Private Shared Function _Add(Of T As Class)(ParamArray rows As T()) As T()
        ' The rows go only to the main store, because TestStore.Add always opens a
        ' DocuProDataContext. Auditing and iDoc County rows are added through their own contexts
        ' instead. All rows are saved in one SaveChanges and the same array is returned, so the
        ' ids EF fills in on save are read from the objects passed in. Rows of different entity
        ' types may be mixed, since each is added to the set of its runtime type.
        Return TestStore.Add(ConnectionString, rows)
    End Function

    ''' <summary>
    ''' Reads the whole table in a new context without tracking, so the result shows what the DAL
    ''' committed rather than entities cached by an earlier context. The store outlives a single
    ''' test, so the result holds the rows of every test that ran before, which is why most
    ''' assertions filter on the ids a test added itself.
    ''' </summary>
    Private Shared Function _Rows(Of T As Class)() As List(Of T)
        Using ctx As New DocuProDataContext(ConnectionString)
            Return ctx.Set(Of T)().AsNoTracking().ToList()
        End Using
    End Function

    ''' <summary>
    ''' Adds one document with the given number and returns it with its generated DocumentId. Each
    ''' test passes its own number so its documents can be told apart.
    ''' </summary>
    Private Shared Function _Document(number As String) As DocumentEntity
        Return _Add(New DocumentEntity With {.DocumentNumber = number, .ReturnToSelectionName = "SMITH TITLE"})(0)
    End Function

    ''' <summary>AuditingDal.DeleteAuditRecords: only the older records of the named database go, in its transaction.</summary>
    <Fact>
    Public Sub AuditPurgeDeletesOlderRecordsOfTheDatabase()
        ' These rows belong to the auditing store, which _Add cannot reach, so they are saved
        ' through the auditing context directly.
        Using ctx As New DocuproAuditingDataContext(AuditingConnectionString)
            ctx.AuditRecordEntities.AddRange({
                New AuditRecordEntity With {.DatabaseName = "DocuPro", .TableName = "Old", .UpdateDate = #2020-01-01#},
                New AuditRecordEntity With {.DatabaseName = "DocuPro", .TableName = "New", .UpdateDate = #2024-01-01#},
                New AuditRecordEntity With {.DatabaseName = "Other", .TableName = "OtherOld", .UpdateDate = #2020-01-01#}})
            ctx.SaveChanges()
        End Using
        ' The cut-off is 2023-01-01 for "DocuPro". "Old" (DocuPro, 2020) is older and goes. "New"
        ' (DocuPro, 2024) is newer and stays. "OtherOld" is as old as "Old" but stays because its
        ' DatabaseName differs.
        Call New AuditingDal(AuditingConnectionString).DeleteAuditRecords(#2023-01-01#, "DocuPro")
        Using ctx As New DocuproAuditingDataContext(AuditingConnectionString)
            ' Sorting the names makes the comparison independent of the order the store returns
            ' rows in.
            Assert.Equal({"New", "OtherOld"}, ctx.AuditRecordEntities.Select(Function(r) r.TableName).OrderBy(Function(n) n).ToArray())
        End Using
    End Sub

    ''' <summary>BookVaultDal.TruncateTables and HistoricalIndexDal.TruncateTables empty their tables.</summary>
    <Fact>
    Public Sub BookVaultAndHistoricalIndexWipesEmptyTheirTables()
        ' The parent is saved first so its generated BookVaultID exists for the image row; the
        ' listing and its image follow the same order.
        Dim vault = _Add(New BookVaultEntity With {.Name = "VAULT"})(0)
        _Add(New BookVaultImageEntity With {.BookVaultID = vault.BookVaultID, .RelativePath = "v", .FileName = "1.tif"})
        Dim listing = _Add(New HistoricalIndexListingEntity With {.Name = "INDEX"})(0)
        _Add(New HistoricalIndexImageEntity With {.HistoricalIndexListingId = listing.HistoricalIndexListingId, .PageNumber = 1})
        ' The assertions that follow check the parent and the child tables alike, so each
        ' TruncateTables call has to empty both.
        Call New BookVaultDal(ConnectionString).TruncateTables()
        Call New HistoricalIndexDal(ConnectionString).TruncateTables()
        Assert.Empty(_Rows(Of BookVaultEntity)())
        Assert.Empty(_Rows(Of BookVaultImageEntity)())
        Assert.Empty(_Rows(Of HistoricalIndexListingEntity)())
        Assert.Empty(_Rows(Of HistoricalIndexImageEntity)())
    End Sub

    ''' <summary>
    ''' DocumentDal.DeleteDocumentEntityWithRelatedEntities: the document and its child rows go, the print of its
    ''' birth record is voided, the documents it released lose the mark, its workflow entries lose their task; the
    ''' rows of other documents stay. A second birth record makes the void's subquery fail: nothing is deleted.
    ''' </summary>
    <Fact>
    Public Sub DocumentDeleteRemovesItsRelatedRows()
        Dim dal As New DocumentDal(ConnectionString)
        Dim document = _Document("DEL-1")
        ' This document names DEL-1, by document number, in ReleasedBy. After the delete that mark
        ' must be an empty string while the document itself stays.
        Dim released = _Add(New DocumentEntity With {.DocumentNumber = "DEL-2", .ReturnToSelectionName = "X", .ReleasedBy = "DEL-1"})(0)
        Dim id = document.DocumentId
        ' The birth record refers to this status by MaritalStatusID 901, so the status row is
        ' saved before it.
        _Add(New MaritalStatusEntity With {.MaritalStatusID = 901, .Status = "SINGLE"})
        Dim birth = _Add(New BirthAndDeathEntity With {.DocumentID = id, .MaritalStatusID = 901, .SurvivingSpouseName = ""})(0)
        ' The print points at the birth record through ItemId with TypeId 1. It starts unvoided,
        ' so the later check shows the delete set Void and the reason.
        Dim print = _Add(New SecurityPaperPrintEntity With {.TypeId = 1, .ItemId = birth.BirthDeathID, .Void = False})(0)
        ' One image for each document. Only the released document's image may survive the delete.
        _Add(New ImageEntity With {.DocumentId = id}, New ImageEntity With {.DocumentId = released.DocumentId})
        _Add(New LegalEntity With {.DocumentId = id})
        Dim party = _Add(New PartyEntity With {.DocumentId = id, .PartyName = "SMITH"})(0)
        _Add(New PartyAddressEntity With {.PartyId = party.PartyId, .City = "TOWN"})
        _Add(New RelatedDocumentEntity With {.DocumentId = id, .RelatedDocumentId = released.DocumentId, .Released = True, .Comments = ""})
        ' A workflow entry for the document (ItemType 2, ItemId the document id) with task 7.
        ' After the delete the entry stays but its WorkflowTaskId must be 0.
        Dim entry = _Add(New EventLogEntity With {.ItemType = 2, .ItemId = id, .WorkflowTaskId = 7})(0)

        ' With the twin present the call returns False. The next two checks then find the document
        ' and its party still there, so the failed call left nothing half deleted.
        Dim twin = _Add(New BirthAndDeathEntity With {.DocumentID = id, .MaritalStatusID = 901, .SurvivingSpouseName = ""})(0)
        Assert.False(dal.DeleteDocumentEntityWithRelatedEntities(document))
        Assert.Contains(_Rows(Of DocumentEntity)(), Function(d) d.DocumentId = id)
        Assert.Single(_Rows(Of PartyEntity)().Where(Function(p) p.DocumentId.Equals(id)))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' Removing the twin leaves exactly one birth record for the document, the case in
            ' which the second call succeeds.
            ctx.BirthAndDeathEntities.Remove(ctx.BirthAndDeathEntities.Find(twin.BirthDeathID))
            ctx.SaveChanges()
        End Using

        Assert.True(dal.DeleteDocumentEntityWithRelatedEntities(document))
        Assert.DoesNotContain(_Rows(Of DocumentEntity)(), Function(d) d.DocumentId = id)
        Assert.DoesNotContain(_Rows(Of BirthAndDeathEntity)(), Function(b) b.DocumentID.Equals(id))
        Assert.DoesNotContain(_Rows(Of LegalEntity)(), Function(l) l.DocumentId.Equals(id))
        Assert.DoesNotContain(_Rows(Of PartyEntity)(), Function(p) p.DocumentId.Equals(id))
        Assert.DoesNotContain(_Rows(Of PartyAddressEntity)(), Function(a) a.PartyId = party.PartyId)
        Assert.DoesNotContain(_Rows(Of RelatedDocumentEntity)(), Function(r) r.DocumentId.Equals(id))
        ' Of the two images added above, only the released document's remains; the deleted
        ' document's image is gone.
        Assert.Equal({released.DocumentId}, _Rows(Of ImageEntity)().Where(Function(i) i.DocumentId.Equals(id) OrElse i.DocumentId.Equals(released.DocumentId)).Select(Function(i) i.DocumentId.Value))
        Assert.Equal("", _Rows(Of DocumentEntity)().Single(Function(d) d.DocumentId = released.DocumentId).ReleasedBy)
        Dim voided = _Rows(Of SecurityPaperPrintEntity)().Single(Function(p) p.Id = print.Id)
        Assert.True(voided.Void)
        Assert.Equal("Document Deleted From System", voided.VoidReason)
        Assert.Equal(0, _Rows(Of EventLogEntity)().Single(Function(e) e.EntryId = entry.EntryId).WorkflowTaskId)
    End Sub

    ''' <summary>
    ''' DocumentDal.DeleteDocumentImages, DeleteDocumentLegals and DeleteDocumentParties remove the rows of that document
    ''' only; ClearSourceReturnMethods empties its table.
    ''' </summary>
    <Fact>
    Public Sub DocumentChildDeletesAndSourceReturnMethodsWipe()
        Dim dal As New DocumentDal(ConnectionString)
        ' Two documents each get an image, a legal and a party. Only the first document's rows are
        ' deleted, so among these rows only those of ids(1) may remain.
        Dim ids = {_Document("CHILD-1").DocumentId, _Document("CHILD-2").DocumentId}
        For Each id In ids
            _Add(New ImageEntity With {.DocumentId = id})
            _Add(New LegalEntity With {.DocumentId = id})
            _Add(New PartyEntity With {.DocumentId = id})
        Next
        ' A row is added so ClearSourceReturnMethods has something to remove.
        _Add(New SourceReturnMethodsEntity With {.SourceID = 1, .ReturnMethodID = 2})
        dal.DeleteDocumentImages(ids(0))
        dal.DeleteDocumentLegals(ids(0))
        dal.DeleteDocumentParties(ids(0))
        dal.ClearSourceReturnMethods()
        ' Rows of other tests are filtered out by the two ids. GetValueOrDefault lets rows with no
        ' DocumentId fall out of the filter.
        Assert.Equal({ids(1)}, _Rows(Of ImageEntity)().Where(Function(i) ids.Contains(i.DocumentId.GetValueOrDefault)).Select(Function(i) i.DocumentId.Value))
        Assert.Equal({ids(1)}, _Rows(Of LegalEntity)().Where(Function(l) ids.Contains(l.DocumentId.GetValueOrDefault)).Select(Function(l) l.DocumentId.Value))
        Assert.Equal({ids(1)}, _Rows(Of PartyEntity)().Where(Function(p) ids.Contains(p.DocumentId.GetValueOrDefault)).Select(Function(p) p.DocumentId.Value))
        Assert.Empty(_Rows(Of SourceReturnMethodsEntity)())
    End Sub

    ''' <summary>DocumentDal.TruncateDocumentDataWithChildren: every document table is emptied, print queues and receipts too.</summary>
    <Fact>
    Public Sub WipeOfAllDocumentDataEmptiesTheDocumentTables()
        Dim document = _Document("WIPE-1")
        _Add(New ImageEntity With {.DocumentId = document.DocumentId})
        _Add(New LegalEntity With {.DocumentId = document.DocumentId})
        _Add(New PartyEntity With {.DocumentId = document.DocumentId})
        Dim queue = _Add(New PrintQueueEntity With {.Workstation = "WS"})(0)
        _Add(New PrintQueueItemEntity With {.PrintQueueID = queue.PrintQueueID, .DocumentID = document.DocumentId})
        ' The method returns an empty string on this run. It empties the whole document tables, so
        ' documents added by other tests of this class go as well.
        Assert.Equal(String.Empty, New DocumentDal(ConnectionString).TruncateDocumentDataWithChildren())
        Assert.Empty(_Rows(Of DocumentEntity)())
        Assert.Empty(_Rows(Of ImageEntity)())
        Assert.Empty(_Rows(Of LegalEntity)())
        Assert.Empty(_Rows(Of PartyEntity)())
        Assert.Empty(_Rows(Of PrintQueueItemEntity)())
        Assert.Empty(_Rows(Of PrintQueueEntity)())
    End Sub

    ''' <summary>InstrumentDal.TruncateInstrumentsTable: instruments and the tables keyed by them are emptied.</summary>
    <Fact>
    Public Sub InstrumentTableResetEmptiesTheInstrumentTables()
        ' The instrument is saved first so the form row can carry its generated InstrumentId.
        Dim instrument = _Add(New InstrumentEntity With {.Name = "DEED", .Code = "D"})(0)
        _Add(New InstrumentFormEntity With {.InstrumentId = instrument.InstrumentId, .ReportDefinitionId = 1})
        Call New InstrumentDal(ConnectionString).TruncateInstrumentsTable()
        Assert.Empty(_Rows(Of InstrumentEntity)())
        Assert.Empty(_Rows(Of InstrumentFormEntity)())
    End Sub

    ''' <summary>LegalsDal: DeleteCity and DeleteSubdivision remove the one row; ReseedTRSTable and TruncateSubdivisionsTable empty theirs.</summary>
    <Fact>
    Public Sub CitySubdivisionAndTrsDeletes()
        Dim dal As New LegalsDal(ConnectionString)
        ' Two cities and two subdivisions; only the first of each is deleted by id.
        Dim cities = _Add(New CityEntity With {.CityName = "A"}, New CityEntity With {.CityName = "B"})
        Dim subdivisions = _Add(New SubdivisionEntity With {.Name = "S1"}, New SubdivisionEntity With {.Name = "S2"})
        _Add(New TownshipRangeSectionEntity With {.Township = "1"})
        dal.DeleteCity(cities(0).CityId)
        dal.DeleteSubdivision(subdivisions(0).SubdivisionId)
        Assert.Equal({"B"}, _Rows(Of CityEntity)().Where(Function(c) cities.Any(Function(x) x.CityId = c.CityId)).Select(Function(c) c.CityName))
        ' This compares every subdivision row in the store, so it holds only while no other test
        ' leaves subdivisions behind.
        Assert.Equal({"S2"}, _Rows(Of SubdivisionEntity)().Select(Function(s) s.Name))
        ' The township row added above exists so this call has a row to clear.
        dal.ReseedTRSTable(1)
        dal.TruncateSubdivisionsTable()
        Assert.Empty(_Rows(Of TownshipRangeSectionEntity)())
        Assert.Empty(_Rows(Of SubdivisionEntity)())
    End Sub

    ''' <summary>
    ''' LegalsDal.CorrectLegalSorts and PartyDal.CorrectPartySorts renumber the sorts from 1 within each document
    ''' (and party type) in the documents of the range, keeping their order; the count is the rows renumbered.
    ''' </summary>
    <Fact>
    Public Sub LegalAndPartySortCorrections()
        Dim first = _Document("SORT-1")
        Dim outside = _Document("SORT-2")
        ' For SORT-1 the legals have sorts 9, 2 and 5. Renumbering by their order gives 2→1, 5→2
        ' and 9→3, that is {3, 1, 2} in insertion order. SORT-2's legal keeps 4 because the range
        ' covers only SORT-1. Three rows are renumbered, hence the count of 3.
        Dim legals = _Add(New LegalEntity With {.DocumentId = first.DocumentId, .SortOrder = 9}, New LegalEntity With {.DocumentId = first.DocumentId, .SortOrder = 2},
                          New LegalEntity With {.DocumentId = first.DocumentId, .SortOrder = 5}, New LegalEntity With {.DocumentId = outside.DocumentId, .SortOrder = 4})
        ' For SORT-1 the party type 1 sorts are 7 and 3, which become 2 and 1. The one type 2
        ' party, with sort 6, becomes 1, since each type restarts at 1. SORT-2's party keeps 8.
        ' All three SORT-1 parties are counted, hence 3.
        Dim parties = _Add(New PartyEntity With {.DocumentId = first.DocumentId, .PartyType = 1, .SortOrder = 7}, New PartyEntity With {.DocumentId = first.DocumentId, .PartyType = 1, .SortOrder = 3},
                           New PartyEntity With {.DocumentId = first.DocumentId, .PartyType = 2, .SortOrder = 6}, New PartyEntity With {.DocumentId = outside.DocumentId, .PartyType = 1, .SortOrder = 8})
        ' Both bounds are the same id, so the range is the single document SORT-1.
        Assert.Equal(3L, New LegalsDal(ConnectionString).CorrectLegalSorts(first.DocumentId, first.DocumentId))
        Assert.Equal(3L, New PartyDal(ConnectionString).CorrectPartySorts(first.DocumentId, first.DocumentId))
        Dim legalSorts = _Rows(Of LegalEntity)().ToDictionary(Function(l) l.LegalId, Function(l) l.SortOrder)
        Assert.Equal({3, 1, 2, 4}, legals.Select(Function(l) legalSorts(l.LegalId).Value))
        Dim partySorts = _Rows(Of PartyEntity)().ToDictionary(Function(p) p.PartyId, Function(p) p.SortOrder)
        Assert.Equal({2, 1, 1, 8}, parties.Select(Function(p) partySorts(p.PartyId).Value))
    End Sub

    ''' <summary>PrintQueueDal.DeletePrintQueueItemById removes that item only.</summary>
    <Fact>
    Public Sub PrintQueueItemDeleteRemovesThatItem()
        ' Two items with no queue; only the first is deleted by its PrintQueueItemID.
        Dim items = _Add(New PrintQueueItemEntity With {.Description = "ONE"}, New PrintQueueItemEntity With {.Description = "TWO"})
        Call New PrintQueueDal(ConnectionString).DeletePrintQueueItemById(items(0).PrintQueueItemID)
        Dim left = _Rows(Of PrintQueueItemEntity)().Select(Function(i) i.PrintQueueItemID).ToList()
        Assert.DoesNotContain(items(0).PrintQueueItemID, left)
        Assert.Contains(items(1).PrintQueueItemID, left)
    End Sub

    ''' <summary>
    ''' iDocCountyDal.UpdateDocument replaces the document's child rows with the ones it carries and keeps its images;
    ''' RemoveDocumentAndRelatedRecords, RemoveImageRecord and RemoveHistoricalIndexImageRecord delete their rows;
    ''' another document's rows stay.
    ''' </summary>
    <Fact>
    Public Sub IDocCountyUpdateAndDeletes()
        Dim doc As New IDoc.DocumentEntity With {.DocumentNumber = "ID-1"}
        Dim other As New IDoc.DocumentEntity With {.DocumentNumber = "ID-2"}
        Dim listing As New IDoc.HistoricalIndexEntity With {.Name = "INDEX"}
        ' The iDoc County store is outside _Add's reach, so rows are saved through its context.
        ' The first SaveChanges gives the documents and the listing their ids before the child
        ' rows refer to them.
        Using ctx As New iDocCountyDataContext(IDocConnectionString)
            ctx.DocumentEntities.AddRange({doc, other})
            ctx.HistoricalIndexEntities.Add(listing)
            ctx.SaveChanges()
            ctx.LegalEntities.AddRange({New IDoc.LegalEntity With {.DocumentId = doc.DocumentId, .Legal = "OLD"}, New IDoc.LegalEntity With {.DocumentId = other.DocumentId}})
            ctx.PartyEntities.Add(New IDoc.PartyEntity With {.DocumentId = doc.DocumentId})
            ctx.ImageEntities.AddRange({New IDoc.ImageEntity With {.DocId = doc.DocumentId}, New IDoc.ImageEntity With {.DocId = other.DocumentId}, New IDoc.ImageEntity With {.DocId = other.DocumentId}})
            ctx.HistoricalIndexImageEntities.Add(New IDoc.HistoricalIndexImageEntity With {.HistoricalIndexId = listing.HistoricalIndexId})
            ctx.SaveChanges()
        End Using
        Dim dal As New iDocCountyDal(IDocConnectionString)
        ' The update carries one legal and no parties. The old legal and the party must be
        ' replaced by just "NEW", and the document's one image must stay.
        Dim update As New IDoc.DocumentEntity With {.DocumentId = doc.DocumentId, .DocumentNumber = "ID-1"}
        update.Legals.Add(New IDoc.LegalEntity With {.Legal = "NEW"})
        Assert.Equal(String.Empty, dal.UpdateDocument(update))
        Using ctx As New iDocCountyDataContext(IDocConnectionString)
            Assert.Equal({"NEW"}, ctx.LegalEntities.Where(Function(l) l.DocumentId = doc.DocumentId).Select(Function(l) l.Legal).ToArray())
            ' Checks every party in the iDoc County store, which this test alone fills, so the one
            ' party added above must be gone.
            Assert.Empty(ctx.PartyEntities)
            Assert.Single(ctx.ImageEntities.Where(Function(i) i.DocId = doc.DocumentId))
        End Using

        Assert.Equal(String.Empty, dal.RemoveDocumentAndRelatedRecords(doc.DocumentId))
        ' The other document has two images. Removing the first leaves one, while the removed
        ' document's image went with RemoveDocumentAndRelatedRecords.
        dal.RemoveImageRecord(dal.GetDocumentImages(other.DocumentId).First().ImageId)
        dal.RemoveHistoricalIndexImageRecord(dal.GeHistoricalIndextImages(listing.HistoricalIndexId).Single().HistoricalIndexImageId)
        Using ctx As New iDocCountyDataContext(IDocConnectionString)
            ' Whole-table checks: after the removals, only the other document and its own rows
            ' remain in the store.
            Assert.Equal({other.DocumentId}, ctx.DocumentEntities.Select(Function(d) d.DocumentId).ToArray())
            Assert.Equal({other.DocumentId}, ctx.LegalEntities.Select(Function(l) l.DocumentId.Value).ToArray())
            Assert.Equal({other.DocumentId}, ctx.ImageEntities.Select(Function(i) i.DocId.Value).ToArray())
            Assert.Empty(ctx.HistoricalIndexImageEntities)
        End Using
    End Sub

    ''' <summary>
    ''' UtilitiesDal.BackupDatabase, RebuildDatabaseIndexes and SetAuditingTrigger: statements only a server has run
    ''' without touching the data.
    ''' </summary>
    <Fact>
    Public Sub BackupReindexAndTriggersRun()
        ' A document is added so the final check can show that the server statements left the data
        ' in place.
        Dim document = _Document("SERVER-1")
        Dim dal As New UtilitiesDal(ConnectionString)
        ' The backup is pointed at a folder under the temp path.
        dal.BackupDatabase(IO.Path.Combine(IO.Path.GetTempPath(), "RawSqlTestsBackup"), "DocuPro", "1.0")
        dal.RebuildDatabaseIndexes()
        ' The trigger is turned off and then on again; the check afterwards only shows the
        ' document is untouched.
        dal.SetAuditingTrigger("Documents", False)
        dal.SetAuditingTrigger("Documents", True)
        Assert.Contains(_Rows(Of DocumentEntity)(), Function(d) d.DocumentId = document.DocumentId)
    End Sub

    ''' <summary>
    ''' UtilitiesDal.GetFeeInputLengths, LoadDocumentProField, GetServerDateAndTime, GetSqlServerVersionInfo and
    ''' GetNumberOfMigrationsRan: lengths and types from the model's store columns, the clock, a version text, and the
    ''' one entry EF's schema creation records in __MigrationHistory.
    ''' </summary>
    <Fact>
    Public Sub FieldLengthDateVersionAndMigrationLookUps()
        Dim dal As New UtilitiesDal(ConnectionString)
        ' Keyed by field name (StringValue) with the column length (IntegerValue), read from the
        ' model's store columns: Book 30, Page 10 and Grantee 140.
        Dim lengths = dal.GetFeeInputLengths().ToDictionary(Function(l) l.StringValue, Function(l) l.IntegerValue)
        Assert.Equal(30, lengths("Book"))
        Assert.Equal(10, lengths("Page"))
        Assert.Equal(140, lengths("Grantee"))

        ' The field is named by table and column. The call fills DataType and MaxLength from the
        ' store column, and MaxLength comes back as text ("50").
        Dim field = dal.LoadDocumentProField(New DocuProCommon.POCO.DocumentProField With {.TableName = "Documents", .DocumentProFieldName = "FileNumber"})
        Assert.Equal("varchar", field.DataType)
        Assert.Equal("50", field.MaxLength)

        ' A window of one minute each side of the local clock allows for the time the call takes.
        Assert.InRange(dal.GetServerDateAndTime(), DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))
        Assert.Contains("SQL Server", dal.GetSqlServerVersionInfo())
        Assert.Equal(1, dal.GetNumberOfMigrationsRan())
    End Sub

End Class
