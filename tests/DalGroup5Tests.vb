Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Events
Imports DocuProCommon.Interfaces
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports DocuProCommon.Reports.Criteria
Imports DocuProCommon.Reports.Enums
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The fifth group of DALs (sync queues, related documents, reports, return and
''' validation batches, vehicle titles, Torrens certificates), each job through the DAL as its callers
''' call it, on an in-memory store of this class's own.
''' </summary>
Public Class DalGroup5Tests

    ''' <summary>
    ''' This string differs from the other test class's only in its InstanceId value. Every DAL and
    ''' context in this class is built from it, so they share one store across these tests.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup5Tests"

    ''' <summary>
    ''' The Shared constructor creates the store once, before the first test of this class builds
    ''' any DAL.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString))
    End Sub

    ''' <summary>
    ''' The rows go to TestStore.Add as one array. The tests then read store-assigned keys such as
    ''' DocumentId and ReceiptId straight from the objects passed in.
    ''' </summary>
    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    ''' <summary>
    ''' Builds and stores a document with only a number and an optional recorded date. It returns
    ''' the same object, whose DocumentId is then set for linking other rows.
    ''' </summary>
    Private Shared Function _Document(number As String, Optional recorded As Date? = Nothing) As DocumentEntity
        Dim document As New DocumentEntity With {.DocumentNumber = number, .DateRecorded = recorded, .ReturnToSelectionName = ""}
        _Add(document)
        Return document
    End Function

    ''' <summary>Calls a private member of the DAL, the way its report methods would.</summary>
    Private Shared Function _Call(target As Object, name As String, ParamArray args() As Object) As Object
        ' GetMethod looks the member up by name among public and non-public instance methods. A
        ' missing name leaves Nothing and fails on Invoke, and overloads of one name make the
        ' lookup throw AmbiguousMatchException. The result comes back as Object, so callers
        ' DirectCast it, and helpers that fill their argument in place are checked through that
        ' argument.
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    <Fact>
    Public Sub SyncQueuesAddListStampAndRemoveTheirItems()
        Dim dal As New RecordSyncQueueDal(ConnectionString)
        ' Document 701 gets a metadata item and an image item with ImageID 9. Document 702 gets an
        ' image item with ImageID 10, which the deletes below tell apart.
        Dim meta As New RecordSyncQueueEntity With {.DocumentID = 701, .TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeDocumentMetaDataTypeId, .DateTimeStamp = Now, .DocumentNumber = "Q", .ResponseMessage = ""}
        Dim duplicate As New RecordSyncQueueEntity With {.DocumentID = 701, .TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeImageTypeId, .ImageID = 9, .DateTimeStamp = Now, .DocumentNumber = "Q", .ResponseMessage = ""}
        Dim image As New RecordSyncQueueEntity With {.DocumentID = 702, .TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeImageTypeId, .ImageID = 10, .DateTimeStamp = Now, .DocumentNumber = "Q", .ResponseMessage = ""}
        dal.AddQueueItem(meta)
        ' The bulk add is expected to assign RecordSyncID to each item passed, since those ids are
        ' used to mark duplicates.
        dal.AddQueueItems(New List(Of RecordSyncQueueEntity) From {duplicate, image})

        ' The duplicates listed with the item go, the item itself stays and is stamped.
        dal.MarkDocumentSyncQueueItemAsChecked(meta, New List(Of Integer) From {meta.RecordSyncID, duplicate.RecordSyncID}, "Not found")
        Dim items = dal.GetListOfSyncDocumentQueueItems().Where(Function(item) item.DocumentID >= 701 AndAlso item.DocumentID <= 702).ToList()
        Assert.Equal({meta.RecordSyncID, image.RecordSyncID}, items.Select(Function(item) item.RecordSyncID).OrderBy(Function(x) x))
        Assert.Equal("Not found", items.Single(Function(item) item.RecordSyncID = meta.RecordSyncID).ResponseMessage)
        Assert.NotNull(items.Single(Function(item) item.RecordSyncID = meta.RecordSyncID).LastCheckedDate)

        ' An item of no known type, or an image item without an image, deletes nothing and does not fail.
        dal.DeleteQueueItem(New RecordSyncQueueEntity With {.DocumentID = 702, .TypeID = 99, .DocumentNumber = "Q", .ResponseMessage = ""})
        ' The image item without an ImageID removes nothing. The next two calls remove 702's image
        ' by ImageID and 701's metadata item by document, which empties the 701–702 range.
        dal.DeleteQueueItem(New RecordSyncQueueEntity With {.DocumentID = 702, .TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeImageTypeId})
        dal.DeleteQueueItem(New RecordSyncQueueEntity With {.DocumentID = 702, .TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeImageTypeId, .ImageID = 10})
        dal.DeleteQueueItem(New RecordSyncQueueEntity With {.DocumentID = 701, .TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeDocumentMetaDataTypeId})
        Assert.DoesNotContain(dal.GetListOfSyncDocumentQueueItems(), Function(item) item.DocumentID >= 701 AndAlso item.DocumentID <= 702)

        ' The historical index queue.
        _Add(New SyncActionEntity With {.ActionID = 1, .ActionDescription = "Add"}, New SyncItemTypeEntity With {.TypeID = 1, .TypeName = "Document"}, New SyncProcessEntity With {.ProcessID = 1, .Name = "Sync"})
        Dim listing As New HistoricalIndexRecordSyncQueueEntity With {.HistoricalIndexListingID = 5, .TypeID = 1, .ActionID = 1, .ProcessID = 1, .DateTimeStamp = Now, .ResponseMessage = ""}
        ' Both items point at listing 5, so the second is the duplicate that marking removes.
        ' Single then shows one item remains, stamped "Sent".
        Dim again As New HistoricalIndexRecordSyncQueueEntity With {.HistoricalIndexListingID = 5, .TypeID = 1, .ActionID = 1, .ProcessID = 1, .DateTimeStamp = Now, .ResponseMessage = ""}
        dal.AddHistoricalIndexQueueItems(New List(Of HistoricalIndexRecordSyncQueueEntity) From {listing, again})
        dal.MarkHistoricalIndexSyncQueueItemAsChecked(listing, New List(Of Integer) From {listing.RecordSyncID, again.RecordSyncID}, "Sent")
        Assert.Equal("Sent", dal.GetListOfSyncHistoricalIndexQueueItems().Single().ResponseMessage)
        ' The removal takes ids, and removing the stamped item leaves the historical queue empty.
        dal.RemoveHistoricalIndexSyncQueueRecords(New List(Of Integer) From {listing.RecordSyncID})
        Assert.Empty(dal.GetListOfSyncHistoricalIndexQueueItems())
    End Sub

    <Fact>
    Public Sub RemovalsForIDocAreFoundInTheEventLog()
        Dim since = New Date(2026, 3, 1)
        ' The rows are a removal flag at the cut-off time, a deletion after it, a deletion before
        ' it, and a save after it.
        _Add(New EventLogEntity With {.Title = "Flagged For Removal", .Details = "Flagged for iDoc Removal: 2026-0001", .ItemId = 801, .EventDateTime = since},
             New EventLogEntity With {.Title = "Document Deleted", .Details = "Document 2026-0002 deleted", .ItemId = 802, .EventDateTime = since.AddDays(1)},
             New EventLogEntity With {.Title = "Document Deleted", .Details = "Document 2025-0009 deleted", .ItemId = 803, .EventDateTime = since.AddDays(-1)},
             New EventLogEntity With {.Title = "Document Saved", .Details = "Document 2026-0003 saved", .ItemId = 804, .EventDateTime = since.AddDays(1)})
        Dim dal As New RecordSyncQueueDal(ConnectionString)

        ' From the cut-off on, only the flag and the later deletion count. The flag sits exactly
        ' at the cut-off, so that bound is inclusive, and the save entry never counts. Each number
        ' is taken out of the Details text.
        Dim removals = dal.GetRemovalsForiDocSync(since).Where(Function(item) item.DocumentId >= 801 AndAlso item.DocumentId <= 804).OrderBy(Function(item) item.DocumentId).ToList()
        Assert.Equal({"2026-0001", "2026-0002"}, removals.Select(Function(item) item.Number))
        ' With Nothing as the cut-off, the earlier deletion is counted too, giving three.
        Assert.Equal(3, dal.GetRemovalsForiDocSync(Nothing).Where(Function(item) item.DocumentId >= 801 AndAlso item.DocumentId <= 804).Count())

        Dim flag As EventLogEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The flag's EntryId is read back from the store to pass into the flag checks.
            flag = ctx.EventLogEntities.Single(Function(item) item.ItemId = 801)
        End Using
        ' Document 801 with its own flag's entry id gives False. Document 802 with that same id
        ' gives True. Document 804, which has only a save entry, gives False with 0.
        Assert.False(dal.IsDocFlaggedForiDocRemoval(801, flag.EntryId))
        Assert.True(dal.IsDocFlaggedForiDocRemoval(802, flag.EntryId))
        Assert.False(dal.IsDocFlaggedForiDocRemoval(804, 0))
    End Sub

    <Fact>
    Public Sub RelatedDocumentsAreLinkedListedAndUnlinked()
        Dim deed = _Document("R-1")
        Dim mortgage = _Document("R-2")
        Dim release = _Document("R-3")
        Dim dal As New RelatedDocumentDal(ConnectionString)
        ' The mortgage lists the deed, the release lists the mortgage, and the release also lists
        ' "OLD-7" by number only, with no RelatedDocumentId.
        dal.AddRelatedDocumentEntity(New RelatedDocumentEntity With {.DocumentId = mortgage.DocumentId, .RelatedDocumentId = deed.DocumentId, .RelatedDocumentNumber = "R-1", .Comments = ""})
        dal.AddRelatedDocumentEntity(New RelatedDocumentEntity With {.DocumentId = release.DocumentId, .RelatedDocumentId = mortgage.DocumentId, .RelatedDocumentNumber = "R-2", .Comments = ""})
        dal.AddRelatedDocumentEntity(New RelatedDocumentEntity With {.DocumentId = release.DocumentId, .RelatedDocumentNumber = "OLD-7", .Comments = ""})

        ' Links have a direction: the mortgage lists the deed, but not the reverse.
        Assert.True(dal.RelatedExists(mortgage.DocumentId, deed.DocumentId))
        Assert.False(dal.RelatedExists(deed.DocumentId, mortgage.DocumentId))

        ' Export: what the mortgage lists (the deed) and what lists the mortgage (the release).
        Dim relatedTo = dal.GetRelatedToDocumentsByDocumentIdForExport(New List(Of Integer) From {mortgage.DocumentId})
        Assert.Equal(deed.DocumentId, relatedTo.Single().RelatedDocumentId)
        Assert.Equal(mortgage.DocumentId, relatedTo.Single().DocumentId)
        ' The stored row has the release as DocumentId. The "from" result swaps the roles,
        ' reporting the asked mortgage as DocumentId and the release that lists it as
        ' RelatedDocumentId.
        Dim relatedFrom = dal.GetRelatedFromDocumentsByDocumentId(New List(Of Integer) From {mortgage.DocumentId})
        Assert.Equal(release.DocumentId, relatedFrom.Single().RelatedDocumentId)
        Assert.Equal(mortgage.DocumentId, relatedFrom.Single().DocumentId)

        ' SVQ removal report: the numbers of the documents that list each item.
        Dim items As New List(Of SVQRemovalItem) From {New SVQRemovalItem With {.DocumentID = deed.DocumentId}, New SVQRemovalItem With {.DocumentID = mortgage.DocumentId, .RelatedDocNumber = "X-1"}}
        ' Each item's RelatedDocNumber is filled from the numbers of the documents that list it.
        ' An existing value is kept and the new number appended after ", ", giving "X-1, R-3".
        dal.PopulateSVQRemovalsRelatedDocs(items)
        Assert.Equal("R-2", items(0).RelatedDocNumber)
        Assert.Equal("X-1, R-3", items(1).RelatedDocNumber)
        ' The cancellation event is published only after PopulateSVQRemovalsRelatedDocs has
        ' returned, so the results checked above were already produced.
        DocuProEventAggregator.GetEvent(Of SVQRemovalReportBackgroundWorkerCancelled)().Publish(True)

        ' A link with no related id is removed by the listing document's id and the number text.
        ' The release keeps its mortgage link as its single export row.
        dal.RemoveRelatedDocumentRecord(release.DocumentId, "OLD-7")
        Assert.Single(dal.GetRelatedToDocumentsByDocumentIdForExport(New List(Of Integer) From {release.DocumentId}))
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.False(ctx.RelatedDocumentEntities.Any(Function(item) item.RelatedDocumentNumber = "OLD-7"))
        End Using
    End Sub

    <Fact>
    Public Sub ReceiptReportDataSumsTheUnvoidedTransactions()
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' The payment amounts are compared as currency text such as "$7.00", which depends on the
        ' thread culture. The Finally block puts the previous culture back even when an assertion
        ' fails.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try
            Dim receipt As New ReceiptEntity With {.ReceiptNumber = "900"}
            ' The voided receipt holds only the -7 refund, which the adjustment summary must leave
            ' out.
            Dim voided As New ReceiptEntity With {.ReceiptNumber = "901", .Void = True}
            _Add(receipt, voided)
            Dim fee1 As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Fee", .PaymentType = "Cash", .Amount = -12.5D}
            Dim fee2 As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Fee", .PaymentType = "Cash", .Amount = -3D}
            Dim cash As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .PaymentType = "Cash", .Amount = 20D}
            Dim check1 As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .PaymentType = "Check", .PaymentReference = "1001", .Amount = 5D}
            Dim check2 As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .PaymentType = "Check", .PaymentReference = "1001", .Amount = 2D}
            Dim change As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Change", .PaymentType = "Cash", .Amount = -4.5D}
            ' The voided 100 payment and its receipt-level counterpart are left out: Received is
            ' 20 + 5 + 2 + 1 = 28, not 128.
            Dim voidedPayment As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .PaymentType = "Cash", .Amount = 100D, .Void = True}
            Dim deposit As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .PaymentType = "Deposit", .Amount = 1D}
            Dim adjustment As New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Refund", .Amount = -2D, .AffectsCash = True}
            Dim voidedAdjustment As New TransactionEntity With {.ReceiptId = voided.ReceiptId, .TransactionType = "Refund", .Amount = -7D, .AffectsCash = True}
            _Add(fee1, fee2, cash, check1, check2, change, voidedPayment, deposit)
            _Add(adjustment, voidedAdjustment)
            Dim dal As New ReportsDal(ConnectionString)

            Dim poa = dal.GetReceiptReportPayments(receipt.ReceiptId, True)
            ' The sort is on the text, so "$1.00" < "$20.00" < "$7.00". The two checks with
            ' reference "1001" appear as one "$7.00" payment, 5 + 2.
            Assert.Equal({"$1.00", "$20.00", "$7.00"}, poa.OrderBy(Function(p) p.PaymentAmount).Select(Function(p) p.PaymentAmount))
            Dim lines = dal.GetReceiptReportPayments(receipt.ReceiptId, False)
            ' With False, the Deposit payment is left off the lines, and the two checks are still
            ' merged under their shared reference.
            Assert.DoesNotContain(lines, Function(p) p.PaymentType = "Deposit")
            Assert.Contains(lines, Function(p) p.PaymentType = "Check" AndAlso p.PaymentReferenceNumber = "1001" AndAlso p.PaymentAmount = "$7.00")

            Dim summary = dal.GetReceiptReportPaymentSummary(receipt.ReceiptId, False)
            ' The expected 22 equals 12.5 + 3 + 4.5 + 2, the unvoided rows with negative amounts.
            ' Change is the -4.5 row alone, and the True argument flips Fees to -22.
            Assert.Equal(22D, summary.Fees)
            Assert.Equal(28D, summary.Received)
            Assert.Equal(-4.5D, summary.Change)
            Assert.Equal(-22D, dal.GetReceiptReportPaymentSummary(receipt.ReceiptId, True).Fees)

            ' The transaction ids are passed as text. They cover the live refund, the refund on
            ' the voided receipt, and a Fee row.
            Dim ids = New List(Of String) From {CStr(adjustment.TransactionId), CStr(voidedAdjustment.TransactionId), CStr(fee1.TransactionId)}
            ' With True only the Refund type comes back, totalling -2, so the voided receipt's -7
            ' is not in it. With Nothing, the same ids give two summary items.
            Dim totals = dal.GetReceiptAdjustmentSummaryItems(ids, True)
            Assert.Equal("Refund", totals.Single().AdjustmentType)
            Assert.Equal(-2D, totals.Single().Total)
            Assert.Equal(2, dal.GetReceiptAdjustmentSummaryItems(ids, Nothing).Count)
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub FeeAndReceptionReportFiltersByClassAndInstrumentGroupAndSorts()
        Dim deedInstrument As New InstrumentEntity With {.Name = "FR Deed"}
        Dim lienInstrument As New InstrumentEntity With {.Name = "FR Lien"}
        _Add(deedInstrument, lienInstrument)
        ' Instrument group 71 holds only the deed instrument, so the group filter keeps the two
        ' deed documents.
        _Add(New InstrumentGroupInstrumentEntity With {.InstrumentGroupId = 71, .InstrumentId = deedInstrument.InstrumentId})
        Dim first = _Document("FR-3", New Date(2026, 2, 3))
        Dim second = _Document("FR-1", New Date(2026, 2, 1))
        Dim third = _Document("FR-2", New Date(2026, 2, 2))
        ' Books and pages are 9/10 for FR-3, 10/2 for FR-1 and 9/2 for FR-2. FR-3 is in class 61,
        ' and FR-2 is in classes 61 and 62.
        _Add(New DocumentInstrumentEntity With {.DocumentId = first.DocumentId, .InstrumentId = deedInstrument.InstrumentId, .IsPrimary = True, .Book = "9", .Page = "10"},
             New DocumentInstrumentEntity With {.DocumentId = second.DocumentId, .InstrumentId = deedInstrument.InstrumentId, .IsPrimary = True, .Book = "10", .Page = "2"},
             New DocumentInstrumentEntity With {.DocumentId = third.DocumentId, .InstrumentId = lienInstrument.InstrumentId, .IsPrimary = True, .Book = "9", .Page = "2"},
             New DocumentClassEntity With {.DocumentId = first.DocumentId, .ClassId = 61},
             New DocumentClassEntity With {.DocumentId = third.DocumentId, .ClassId = 61},
             New DocumentClassEntity With {.DocumentId = third.DocumentId, .ClassId = 62})
        Dim dal As New ReportsDal(ConnectionString)
        Dim mine = {first.DocumentId, second.DocumentId, third.DocumentId}

        Dim byClass As New FeeAndReceptionReportCriteria(Of FeeAndReceptionReportIntermediateItem) With {.RestrictByClasses = New List(Of Integer) From {61}}
        ' Class 61 gives FR-3 and FR-2 in id order. FR-2 appears once even though it has two class
        ' rows.
        Assert.Equal({first.DocumentId, third.DocumentId}, dal.GetFeeAndReceptionReportDocumentIds(byClass))
        Dim byGroup As New FeeAndReceptionReportCriteria(Of FeeAndReceptionReportIntermediateItem) With {.RestrictByInstrumentGroups = New List(Of Integer) From {71}}
        Assert.Equal({first.DocumentId, second.DocumentId}, dal.GetFeeAndReceptionReportDocumentIds(byGroup))
        byGroup.RestrictByClasses = New List(Of Integer) From {61}
        ' Setting both restrictions keeps only documents passing each, leaving FR-3 alone.
        Assert.Equal({first.DocumentId}, dal.GetFeeAndReceptionReportDocumentIds(byGroup))
        Dim all As New FeeAndReceptionReportCriteria(Of FeeAndReceptionReportIntermediateItem)
        ' With no restriction, all three come back in creation order, narrowed here to this test's
        ' documents.
        Assert.Equal(mine, dal.GetFeeAndReceptionReportDocumentIds(all).Where(Function(id) mine.Contains(id)))

        all.SortOrder = FeeAndReceptionReportSortOrder.BookAndPage
        ' Book then page are compared as numbers. 9/2 and 9/10 come before 10/2, and page 2 comes
        ' before page 10, which a text comparison would reverse.
        Assert.Equal({"FR-2", "FR-3", "FR-1"}, dal.GetFeeAndReceptionReportDocuments(all, mine.ToList()).Select(Function(item) item.DocumentNumber))
        all.SortOrder = FeeAndReceptionReportSortOrder.DocNumber
        Assert.Equal({"FR-1", "FR-2", "FR-3"}, dal.GetFeeAndReceptionReportDocuments(all, mine.ToList()).Select(Function(item) item.DocumentNumber))
        all.SortOrder = FeeAndReceptionReportSortOrder.RecordOrder
        ' RecordOrder follows DateRecorded, which runs FR-1, FR-2, FR-3 here, the same order the
        ' document numbers give.
        Assert.Equal({"FR-1", "FR-2", "FR-3"}, dal.GetFeeAndReceptionReportDocuments(all, mine.ToList()).Select(Function(item) item.DocumentNumber))
    End Sub

    <Fact>
    Public Sub ReportDefinitionsAreListedReadAndTheirSubdefinitionsRemoved()
        Dim receiptB As New ReportDefinitionEntity With {.Name = "Receipt B", .ReportType = ReportTypes.Receipt, .LayoutData = "<b/>"}
        Dim receiptA As New ReportDefinitionEntity With {.Name = "Receipt A", .ReportType = ReportTypes.Receipt, .LayoutData = "<a/>"}
        Dim title As New ReportDefinitionEntity With {.Name = "Title", .ReportType = ReportTypes.titlecertificate}
        _Add(receiptB, receiptA, title)
        Dim sub1 As New ReportSubDefinitionEntity With {.ReportDefinitionID = receiptA.ReportDefinitionId, .Name = "Lines"}
        Dim sub2 As New ReportSubDefinitionEntity With {.ReportDefinitionID = receiptA.ReportDefinitionId, .Name = "Totals"}
        ' Both sub-definitions belong to "Receipt A", so removing one by its id leaves "Totals" as
        ' the single sub-definition.
        _Add(sub1, sub2)
        Dim dal As New ReportsDal(ConnectionString)

        ' Only the Receipt type's definitions are listed, sorted by name, so "Receipt A" comes
        ' before "Receipt B" though added after it.
        Assert.Equal({"Receipt A", "Receipt B"}, dal.GetReportDefinitionComboBoxItemsByReportType(ReportTypes.Receipt).Select(Function(item) item.DisplayText))
        Assert.Equal("<a/>", dal.GetReportLayoutData(receiptA.ReportDefinitionId))
        Assert.Equal("Title", dal.GetReportName(title.ReportDefinitionId))
        Assert.Equal(ReportTypes.titlecertificate, dal.GetReportTypeForReportDefinition(title.ReportDefinitionId))
        dal.RemoveSubdefinitionRecordsForReport(New List(Of Integer) From {sub1.ReportSubDefinitionID})
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Equal("Totals", ctx.ReportSubDefinitionEntities.Single(Function(item) item.ReportDefinitionID = receiptA.ReportDefinitionId).Name)
        End Using
    End Sub

    <Fact>
    Public Sub AutoIndexAuditCountsRecordedDocumentsAndListsAutoIndexedLegals()
        Dim instrument As New InstrumentEntity With {.Name = "AI Deed"}
        _Add(instrument)
        ' Group 81 holds the one instrument all three documents use as primary.
        _Add(New InstrumentGroupInstrumentEntity With {.InstrumentGroupId = 81, .InstrumentId = instrument.InstrumentId})
        Dim inside = _Document("AI-1", New Date(2025, 5, 10))
        ' One document lies inside the range and two sit on its start and end dates. The expected
        ' count for group 81 is 2.
        Dim atEnd = _Document("AI-2", New Date(2025, 5, 20))
        Dim atStart = _Document("AI-3", New Date(2025, 5, 1))
        For Each doc In {inside, atEnd, atStart}
            _Add(New DocumentInstrumentEntity With {.DocumentId = doc.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True})
        Next
        _Add(New AutoIndexFieldEntryEntity With {.DocumentID = inside.DocumentId, .FieldName = "legal_lot", .ItemID = 3},
             New AutoIndexFieldEntryEntity With {.DocumentID = inside.DocumentId, .FieldName = "legal_block", .ItemID = 3},
             New AutoIndexFieldEntryEntity With {.DocumentID = inside.DocumentId, .FieldName = "legal_lot", .ItemID = 1},
             New AutoIndexFieldEntryEntity With {.DocumentID = inside.DocumentId, .FieldName = "party_name", .ItemID = 7})
        Dim dal As New ReportsDal(ConnectionString)

        Dim criteria As New AutoIndexAuditReportCriteria With {.StartDate = New Date(2025, 5, 1), .EndDate = New Date(2025, 5, 20)}
        criteria.InstrumentGroupFilters.Add(New StandardComboBoxItem(81, "Deeds"))
        Assert.Equal(2, dal.GetRecordedDocumentCount(criteria))
        ' The filter item is changed in place to group 82, which has no instruments, so the same
        ' criteria now count nothing.
        criteria.InstrumentGroupFilters(0).Value = 82
        Assert.Equal(0, dal.GetRecordedDocumentCount(criteria))
        ' The legal fields give item ids 3, 3 and 1, returned once each and ascending. The
        ' party_name row's 7 is not a legal field and is left out.
        Assert.Equal(New Integer?() {1, 3}, dal.GetAutoIndexedLegalItemIds(inside.DocumentId))
    End Sub

    <Fact>
    Public Sub DeathNumberExistsOnlyForADeathRecordWithAPrimaryInstrument()
        Dim death = _Document("D-100")
        Dim birth = _Document("D-101")
        Dim noInstrument = _Document("D-102")
        Dim widowed As New MaritalStatusEntity With {.Status = "Widowed"}
        _Add(widowed)
        ' D-102 has a death record but no instrument row, and D-101 has an instrument but is a
        ' birth record. Only D-100 has both.
        _Add(New DocumentInstrumentEntity With {.DocumentId = death.DocumentId, .IsPrimary = True}, New DocumentInstrumentEntity With {.DocumentId = birth.DocumentId, .IsPrimary = True},
             New BirthAndDeathEntity With {.DocumentID = death.DocumentId, .RecordType = "Death", .SurvivingSpouseName = "", .MaritalStatusID = widowed.MaritalStatusID}, New BirthAndDeathEntity With {.DocumentID = birth.DocumentId, .RecordType = "Birth", .SurvivingSpouseName = "", .MaritalStatusID = widowed.MaritalStatusID},
             New BirthAndDeathEntity With {.DocumentID = noInstrument.DocumentId, .RecordType = "Death", .SurvivingSpouseName = "", .MaritalStatusID = widowed.MaritalStatusID})
        Dim dal As New ReportsDal(ConnectionString)
        Assert.True(dal.DeathNumberExists("D-100"))
        Assert.False(dal.DeathNumberExists("D-101"))
        Assert.False(dal.DeathNumberExists("D-102"))
    End Sub

    <Fact>
    Public Sub PT55HelpersKeepEveryLegalAndPutTheFirstThatDoesNotFitOnTheAttachment()
        Dim doc = _Document("PT-1")
        Dim other = _Document("PT-2")
        Dim city As New CityEntity With {.CityName = "Fargo"}
        _Add(city)
        ' The long text is 120 words joined by single spaces, far past one 55-character line.
        Dim longText = String.Join(" ", Enumerable.Repeat("word", 120))
        _Add(New LegalEntity With {.DocumentId = doc.DocumentId, .SortOrder = 1, .Lot = "5", .Block = "2", .CityId = city.CityId},
             New LegalEntity With {.DocumentId = doc.DocumentId, .SortOrder = 2, .Legal = longText},
             New LegalEntity With {.DocumentId = doc.DocumentId, .SortOrder = 3, .Lot = "7"},
             New PartyEntity With {.DocumentId = doc.DocumentId, .PartyName = "Seller One", .PartyType = PartyTypes.Grantor, .SortOrder = 1},
             New PartyEntity With {.DocumentId = doc.DocumentId, .PartyName = "Seller Two", .PartyType = PartyTypes.Grantor, .SortOrder = 2},
             New PartyEntity With {.DocumentId = doc.DocumentId, .PartyName = "Buyer One", .PartyType = PartyTypes.Grantee, .SortOrder = 1},
             New PartyEntity With {.DocumentId = doc.DocumentId, .PartyName = "Buyer Two", .PartyType = PartyTypes.Grantee, .SortOrder = 2},
             New PartyEntity With {.DocumentId = doc.DocumentId, .PartyName = "Buyer Three", .PartyType = PartyTypes.Grantee, .SortOrder = 3})
        Dim dal As New ReportsDal(ConnectionString)
        ' The tokens are replaced in order by the lot, block, city and legal values, each after
        ' its label.
        Dim args As New PT55ReportArgs With {.LegalFormat = "[lot] [block] [city] [legal]", .LotLabel = "Lot ", .BlockLabel = "Blk ", .CityLabel = "City of ", .LegalLabel = ""}

        Dim rows As New List(Of PT55IntermediaryResult) From {New PT55IntermediaryResult With {.DocumentId = doc.DocumentId}, New PT55IntermediaryResult With {.DocumentId = other.DocumentId}}
        ' The helper returns the rows with Legals filled per document. The document with no legals
        ' gets no non-Nothing entries.
        rows = DirectCast(_Call(dal, "_LoadPT55Legals", rows), List(Of PT55IntermediaryResult))
        Dim legals = rows.Single(Function(row) row.DocumentId = doc.DocumentId).Legals.ToList()
        ' The legals come back ordered by SortOrder, with the CityEntity loaded for the city
        ' token.
        Assert.Equal(New Integer?() {1, 2, 3}, legals.Select(Function(legal) legal.SortOrder))
        Assert.Equal("Fargo", legals(0).CityEntity.CityName)
        Assert.Empty(rows.Single(Function(row) row.DocumentId = other.DocumentId).Legals.Where(Function(legal) legal IsNot Nothing))

        ' The first legal fits; the 599-character second does not, so it and the third go to the attachment.
        Dim result = DirectCast(_Call(dal, "_FormatPT55Legal", legals, args), PT55LegalResult)
        ' The first legal formats to "Lot 5 Blk 2" and the city, padded with spaces to the
        ' 55-character line. The attachment entries are left unpadded.
        Assert.Equal("Lot 5 Blk 2 City of Fargo".PadRight(55), result.MainLegalDescription)
        Assert.Equal({longText, "Lot 7"}, result.AdditionalLegalDescriptions.Select(Function(item) item.LegalDescription))
        ' A line without a space is cut at its 55th character.
        Dim unbroken = New LegalEntity With {.SortOrder = 1, .Legal = New String("X"c, 60)}
        result = DirectCast(_Call(dal, "_FormatPT55Legal", New List(Of LegalEntity) From {unbroken}, New PT55ReportArgs With {.LegalFormat = "[legal]", .LegalLabel = ""}), PT55LegalResult)
        ' Sixty X's give the first 55, then the remaining 5 padded to a second 55-character line,
        ' 110 characters in all.
        Assert.Equal(New String("X"c, 55) & "XXXXX".PadRight(55), result.MainLegalDescription)

        ' Grantors and grantees are each split into a primary and one other by SortOrder. With
        ' three grantees, the other slot holds "[More...see attachment]" instead of a name.
        rows = DirectCast(_Call(dal, "_LoadPT55Parties", rows), List(Of PT55IntermediaryResult))
        Dim row1 = rows.Single(Function(row) row.DocumentId = doc.DocumentId)
        Assert.Equal("Seller One", row1.PrimaryGrantor.PartyName)
        Assert.Equal("Seller Two", row1.OtherGrantor.PartyName)
        Assert.Equal("Buyer One", row1.PrimaryGrantee.PartyName)
        Assert.Equal("[More...see attachment]", row1.OtherGrantee.PartyName)

        ' The parcel string is split on "; ". The first three parcels stay on the main line and
        ' the fourth goes to AdditionalParcels.
        Dim parcels = DirectCast(_Call(dal, "_FormatPT55Parcel", "01-0001-00000; 01-0002-00000; 01-0003-00000; 01-0004-00000"), PT55ParcelResult)
        Assert.Equal("01-0001-00000; 01-0002-00000; 01-0003-00000", parcels.MainParcelString)
        Assert.Equal("01-0004-00000", parcels.AdditionalParcels.Single().Number)
    End Sub

    <Fact>
    Public Sub IndexReportHelpersSetCollateralAndOwnerRows()
        Dim doc = _Document("IX-1")
        Dim bare = _Document("IX-2")
        _Add(New CollateralEntity With {.DocumentId = doc.DocumentId, .Year = "2015", .Make = "Ford", .VIN = "V1", .Notes = "n1"},
             New CollateralEntity With {.DocumentId = doc.DocumentId, .Year = "2018", .Make = "Audi", .VIN = "V2", .Notes = "n2"})
        Dim dal As New ReportsDal(ConnectionString)
        ' Two items share one document and the third has no collateral, so the helper must fill
        ' duplicates alike and leave the bare one empty.
        Dim items As New List(Of IndexReportItem) From {New IndexReportItem With {.DocumentID = doc.DocumentId}, New IndexReportItem With {.DocumentID = doc.DocumentId}, New IndexReportItem With {.DocumentID = bare.DocumentId}}
        ' The helper fills the items in place. Each collateral becomes year, make, VIN and notes
        ' joined by spaces, and the collaterals are joined with "; ".
        _Call(dal, "_LoadCollateralsForGranteeGrantorIndexReport", items)
        Assert.Equal({"2015 Ford V1 n1; 2018 Audi V2 n2", "2015 Ford V1 n1; 2018 Audi V2 n2", ""}, items.Select(Function(item) item.Collateral))

        _Add(New BusinessRegistrationOwnerEntity With {.BusinessRegistrationID = 91, .OwnerFirstName = "Ann", .OwnerLastName = "Lee", .OwnerPhone = "7015551234", .OwnerState = "ND", .Sort = 1},
             New BusinessRegistrationOwnerEntity With {.BusinessRegistrationID = 91, .OwnerFirstName = "Bo", .OwnerLastName = "Ray", .Sort = 2})
        ' The other owners exclude the Sort 1 owner, leaving the second one.
        Dim others = DirectCast(_Call(dal, "_GetBusinessRegistrationOtherOwnerEntities", 91), IEnumerable(Of BusinessRegistrationOwnerEntity))
        Assert.Equal("Bo", others.Single().OwnerFirstName)
        Dim owners As List(Of BusinessRegistrationOwnerEntity)
        Using ctx As New DocuProDataContext(ConnectionString)
            owners = ctx.BusinessRegistrationOwnerEntities.Where(Function(o) o.BusinessRegistrationID = 91).OrderBy(Function(o) o.Sort).ToList()
        End Using
        ' FullName is the first and last names joined by a space. A 10-digit phone becomes "(701)
        ' 555-1234", and a missing phone becomes String.Empty.
        Dim rows = DirectCast(_Call(dal, "_TranslateBusinessRegistrationOwnerEntites", owners), List(Of BusinessRegistrationRenewalReportOwnerItem))
        Assert.Equal("Ann Lee", rows(0).FullName)
        Assert.Equal("(701) 555-1234", rows(0).OwnerPhone)
        Assert.Equal(String.Empty, rows(1).OwnerPhone)
    End Sub

    <Fact>
    Public Sub ReturnAndValidationBatchesAreSavedPreviewedAndReversed()
        Dim batch As New ReturnValidationBatchEntity With {.Username = "clerk", .Timestamp = New Date(2026, 4, 2, 15, 0, 0), .CriteriaBeginDocumentNumber = "", .CriteriaEndDocumentNumber = "",
            .CriteriaBeginRecordDateTime = "", .CriteriaEndRecordDateTime = "", .CriteriaDepartment = "", .CriteriaBook = "", .CriteriaStartPage = "", .CriteriaEndPage = "", .CriteriaVolCert = ""}
        ' Documents 1001–1102 are marked Return. Document 1001 gets a second row marked Validate,
        ' making 103 batch documents.
        For id = 1 To 102
            batch.BatchDocuments.Add(New ReturnValidationBatchDocumentEntity With {.DocumentId = 1000 + id, .Type = "Return"})
        Next
        batch.BatchDocuments.Add(New ReturnValidationBatchDocumentEntity With {.DocumentId = 1001, .Type = "Validate"})
        Dim dal As New ReturnAndValidationBatchesDal(ConnectionString)
        ' SaveBatchEntity stores the batch with its documents and sets BatchId, which the reads
        ' below use.
        dal.SaveBatchEntity(batch)

        ' The batch is stamped in the afternoon of its day. A range ending on that day is expected
        ' to leave it out, while one running into the next day lists it.
        Dim listed = dal.GetBatchListing(New ReturnAndValidationBatchCriteria With {.StartDate = New Date(2026, 4, 2), .EndDate = New Date(2026, 4, 3)})
        Assert.Equal(batch.BatchId, listed.Single().Value)
        ' DisplayText starts with the batch number and a date label.
        Assert.StartsWith($"Batch #{batch.BatchId} - Date: ", listed.Single().DisplayText)
        Assert.Empty(dal.GetBatchListing(New ReturnAndValidationBatchCriteria With {.StartDate = New Date(2026, 4, 1), .EndDate = New Date(2026, 4, 2)}))
        Assert.Equal(103, dal.GetBatchEntityWithDocuments(batch.BatchId).BatchDocuments.Count)

        Dim args As New ReturnValidateBatchReversalPreviewArgs With {.BatchId = batch.BatchId, .ReverseReturns = True}
        ' Without ReturnAll the return preview stops at 100 of the 102 rows. Setting ReturnAll
        ' gives all 102.
        Assert.Equal(100, dal.GetBatchDocumentsForPreview(args).Count)
        args.ReturnAll = True
        Assert.Equal(102, dal.GetBatchDocumentsForPreview(args).Count)
        args.ReverseReturns = False : args.ReverseValidations = True
        ' Reversing validations alone gives the single Validate row.
        Dim validated = dal.GetBatchDocumentsForPreview(args).Single()
        Assert.Equal("Validate", validated.Type)

        dal.RemoveBatchDocument(validated)
        args.ReverseValidations = False
        ' With both reverse flags off and ReturnAll still set, the 102 Return rows remain after
        ' the Validate row is removed.
        Assert.Equal(102, dal.GetBatchDocumentsForPreview(args).Count)
        dal.RemoveBatch(batch.BatchId)
        Assert.Null(dal.GetBatchEntityWithDocuments(batch.BatchId))
        ' RemoveBatch takes the batch's documents with it, so the preview is empty.
        Assert.Empty(dal.GetBatchDocumentsForPreview(args))
    End Sub

    <Fact>
    Public Sub TitleLookupsAndBrandsAreKeptThroughOneGenericPath()
        Dim dal As New TitlesDal(ConnectionString)
        Dim ford As New TitleMakeEntity With {.Code = "FORD", .Name = "Ford", .Active = True}
        Dim audi As New TitleMakeEntity With {.Code = "AUDI", .Name = "Audi", .Active = True}
        dal.AddLookup(ford)
        dal.AddLookup(audi)
        Assert.True(dal.IsTitleLookupCodeInUse(New TitleMakeEntity With {.Code = "FORD"}))
        ' As with the other in-use checks, passing the record's own id excludes it, so its code is
        ' free for itself.
        Assert.False(dal.IsTitleLookupCodeInUse(ford, ford.Id))
        audi.Name = "Audi AG"
        dal.EditLookup(audi)
        ' ActivateLookUps with False deactivates the listed lookups.
        dal.ActivateLookUps(New List(Of ITitleLookup) From {ford}, False)
        ' GetLookups takes the entity type and returns that lookup table. The rename and the
        ' deactivation both show in it.
        Dim makes = dal.GetLookups(GetType(TitleMakeEntity)).Cast(Of TitleMakeEntity)().ToList()
        Assert.Equal("Audi AG", makes.Single(Function(m) m.Code = "AUDI").Name)
        Assert.False(makes.Single(Function(m) m.Code = "FORD").Active)

        ' Search drop-downs: active codes, with the codes the titles use when asked.
        _Add(New TitleEntity With {.Number = "T-1", .Make1 = "FORD", .Make2 = "KIA", .JTWROSConjunction = ""})
        ' Without the flag, only the active make is listed, shown as "name - code".
        Assert.Equal({"Audi AG - AUDI"}, dal.GetMakesForSearchControl(New TitlesSearchDropdownCriteria).Select(Function(item) item.DisplayText))
        ' The flag adds the codes the titles use, even when inactive. A code with no lookup row
        ' shows its code on both sides of the dash.
        Assert.Equal({"Audi AG - AUDI", "Ford - FORD", "KIA - KIA"}, dal.GetMakesForSearchControl(New TitlesSearchDropdownCriteria With {.IncludeRecordsInTitlesTable = True}).Select(Function(item) item.DisplayText))

        Dim brand As New TitleBrandEntity With {.Code = 4, .Name = "Salvage", .Active = True}
        Dim flood As New TitleBrandEntity With {.Code = 5, .Name = "Flood", .Active = True}
        dal.AddBrand(brand)
        dal.AddBrand(flood)
        ' DoesBrandCodeExist excludes the given id. Code 4 exists apart from the flood brand, but
        ' not apart from the brand that owns it.
        Assert.True(dal.DoesBrandCodeExist(4, flood.Id))
        Assert.False(dal.DoesBrandCodeExist(4, brand.Id))
        flood.Name = "Flood damage"
        dal.EditBrand(flood)
        dal.ActivateBrands(New List(Of TitleBrandEntity) From {brand}, False)
        ' GetActiveBrands omits the deactivated brand. GetBrands still returns both.
        Assert.Equal({"Flood damage"}, dal.GetActiveBrands().Select(Function(b) b.Name))
        Assert.Equal(2, dal.GetBrands().Count)
        Assert.False(dal.IsBrandCodeInUse(brand.Id))

        dal.AddProtectedVIN(New ProtectedVinEntity With {.Vin = "1FTEX", .Reason = "Police"})
        Dim vin = dal.GetProtectedVINs().Single()
        vin.Reason = "Court order"
        dal.EditProtectedVIN(vin)
        Assert.Equal("Court order", dal.GetProtectedVINs().Single().Reason)
    End Sub

    <Fact>
    Public Sub TitleLiensVinChecksAndTitleLogWork()
        Dim title As New TitleEntity With {.Number = "T-200", .VIN = "1HGCM", .OwnerName = "Ann Lee", .Make1 = "HOND", .Year = 2004, .JTWROSConjunction = ""}
        _Add(title, New UserEntity With {.UserName = "Clerk2"})
        Dim open As New TitleLienEntity With {.TitleId = title.TitleId, .DocumentId = 300, .LienHolder = "Bank", .Amount = 900D, .Released = False}
        Dim other As New TitleLienEntity With {.TitleId = title.TitleId, .DocumentId = 301, .LienHolder = "Credit Union", .Released = False}
        _Add(open, other)
        Dim dal As New TitlesDal(ConnectionString)

        Dim unreleased = dal.GetTitlesWithUnreleasedLiensByDocumentID(300).Single()
        Assert.Equal("T-200", unreleased.TitleNumber)
        Assert.Equal("Bank", unreleased.LienHolderInformation)
        ' Lien 555 becomes the termination document and the lien counts as released, so the
        ' document-300 lookup is empty and the termination filter finds it.
        dal.TerminateAndReleaseLiens(open.LienId, 555)
        Assert.Empty(dal.GetTitlesWithUnreleasedLiensByDocumentID(300))
        Assert.Equal(open.LienId, dal.GetLiens(New LienCriteria With {.TerminationDocumentId = 555}).Single().LienId)
        ' The Released False filter keeps the second lien and not the released one.
        Assert.Equal(other.LienId, dal.GetLiens(New LienCriteria With {.Released = False}).Single(Function(l) l.LienId = other.LienId OrElse l.LienId = open.LienId).LienId)

        Assert.True(dal.DoesTitleNumberExist("T-200", 0))
        Assert.False(dal.DoesTitleNumberExist("T-200", title.TitleId))
        dal.UpdateTitleType(title.TitleId, "D")
        ' An id with no title gives NotAvailable.
        Assert.Equal(VINTelligenceReturnCodes.NotAvailable, dal.GetVINTelligenceCode(-1))
        dal.UpdateVINReturnCode(title.TitleId, CType(3, VINTelligenceReturnCodes))
        Assert.Equal(CType(3, VINTelligenceReturnCodes), dal.GetVINTelligenceCode(title.TitleId))

        ' Two "Validated" entries and one "Edited" entry go in. The most recent validation entry
        ' is the second one, and the later edit is ignored.
        dal.AddEventLog(New TitleEventLogArgs With {.UserName = "clerk2", .ActionType = "Validated", .Details = "first", .TitleId = title.TitleId})
        dal.AddEventLog(New TitleEventLogArgs With {.UserName = "clerk2", .ActionType = "Validated", .Details = "second", .TitleId = title.TitleId})
        dal.AddEventLog(New TitleEventLogArgs With {.UserName = "clerk2", .ActionType = "Edited", .Details = "third", .TitleId = title.TitleId})
        Dim entry = dal.GetMostRecentVINValidationLogEntry(title.TitleId)
        Assert.Equal("second", entry.Details)
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The log was written with "clerk2" but the user is "Clerk2". The entry still resolves
            ' to that user's id, so the name is matched without regard to case.
            Assert.Equal(ctx.UserEntities.Single(Function(u) u.UserName = "Clerk2").UserId, entry.UserId)
            Assert.Equal("D", ctx.TitleEntities.Single(Function(t) t.TitleId = title.TitleId).TypeCode)
        End Using
    End Sub

    <Fact>
    Public Sub TorrensCertificatesAndTheirTypesAreFound()
        Dim dal As New TorrensCertificateDal(ConnectionString)
        dal.AddTorrensCertificateEntity(New TorrensCertificateEntity With {.CertificateNumber = "C-17", .CreatedByUser = "clerk"})
        Dim internalType As New TorrensCertificateInternalTypeEntity With {.Name = "Owner's duplicate"}
        Dim otherType As New TorrensCertificateInternalTypeEntity With {.Name = "Certificate"}
        _Add(internalType, otherType)
        Dim certificateType As New TorrensCertificateTypeEntity With {.CertificateTypeName = "Duplicate", .InternalTypeID = internalType.InternalTypeID}
        Dim plainType As New TorrensCertificateTypeEntity With {.CertificateTypeName = "Plain"}
        _Add(certificateType, plainType)

        ' A missing certificate number gives 0.
        Assert.NotEqual(0, dal.GetCertificateID("C-17"))
        Assert.Equal(0, dal.GetCertificateID("C-99"))
        ' The certificate type's InternalTypeID is expected back as the enum value of the same
        ' number. A type with none gives None.
        Assert.Equal(CType(internalType.InternalTypeID, TorrensCertificateInternalTypes), dal.GetCertificateInternalTypeForCertificateType(certificateType.CertificateTypeID))
        Assert.Equal(TorrensCertificateInternalTypes.None, dal.GetCertificateInternalTypeForCertificateType(plainType.CertificateTypeID))
        ' The selection lists the internal type names sorted by name.
        Assert.Equal({"Certificate", "Owner's duplicate"}, dal.GetCertificateTypesForSelection().Select(Function(item) item.DisplayText))
    End Sub

End Class
