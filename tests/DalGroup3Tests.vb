Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The third group of DALs (e-recording, receipt detail log, export, historical index, images,
''' instruments), each job through the DAL as the processors call it, on
''' an in-memory store of this class's own. The raw-SQL resets (historical index and instrument
''' tables) are left to the raw-SQL stand-in.
''' </summary>
Public Class DalGroup3Tests

    ''' <summary>
    ''' The in-process store is named by its InstanceId, so every DAL built from this string and
    ''' every DocuProDataContext opened on it in these tests read and write the same rows; nothing
    ''' is reset between facts, which is why later checks use unique codes and numbers and some
    ''' counts are compared with &gt;= rather than exact values.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup3Tests"

    ''' <summary>
    ''' A shared constructor runs once, before the first fact touches the class, so the store is
    ''' created a single time even though xUnit builds a new instance of the class for each fact.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString))
    End Sub

    ''' <summary>
    ''' Every seeded row goes through TestStore under this class's connection string; the facts read
    ''' generated keys such as CustomerId or EPackageID straight after this call, so the add is
    ''' expected to have saved the rows and filled in their identities by the time it returns.
    ''' </summary>
    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    ''' <summary>
    ''' Documents are seeded with a fixed ReturnToSelectionName on every row, and the recorded date
    ''' stays Nothing unless one is passed; the saved entity is returned so callers can use its
    ''' DocumentId.
    ''' </summary>
    Private Shared Function _Document(number As String, Optional recorded As Date? = Nothing) As DocumentEntity
        Dim document As New DocumentEntity With {.DocumentNumber = number, .DateRecorded = recorded, .ReturnToSelectionName = "RETURN"}
        _Add(document)
        Return document
    End Function

    <Fact>
    Public Sub EVendorsAreKeptCheckedAndListed()
        Dim customer As New CustomerEntity With {.Name = "Smith Title", .SelectionName = "SMITH"}
        _Add(customer)
        Dim dal As New ERecordingDal(ConnectionString)
        ' A PaymentType of a single space is stored on purpose: the listing at the end of the
        ' first block is expected to show it as "Charge".
        Dim vendor As New EVendor With {.CustomerID = customer.CustomerId, .VendorCode = "SMT", .VendorName = "Smith Submit", .Username = "smith", .Password = "pw", .PaymentType = " ", .IsG2GVendor = True}
        dal.AddEVendor(vendor)

        ' The second argument is an id to leave out of the check: with 0 nothing is excluded, so
        ' the new code is found, while passing the vendor's own id excludes it, so editing a
        ' vendor does not clash with its own code.
        Assert.True(dal.DoesEVendorCodeExist("SMT", 0))
        Assert.False(dal.DoesEVendorCodeExist("SMT", vendor.EVendorID))
        Assert.True(dal.DoesEVendorNameExist("Smith Submit", 0))
        Assert.True(dal.DoesEVendorUsernameExist("smith", 0))
        Assert.True(dal.IsEVendorCodeValid("SMT"))
        Assert.Equal(vendor.EVendorID, dal.GetEVendorID("SMT"))
        Assert.Equal("Smith Submit", dal.GetEVendorName("SMT"))
        ' The listing is expected to join in the customer's name, map the blank payment type to
        ' "Charge" and copy the password into RetypePassword, as the three asserts below check.
        Dim listed = dal.GetEVendorList().Single(Function(v) v.EVendorID = vendor.EVendorID)
        Assert.Equal("Smith Title", listed.CustomerName)
        Assert.Equal("Charge", listed.PaymentType)
        Assert.Equal("pw", listed.RetypePassword)

        vendor.PaymentType = "Debit"
        vendor.VendorName = "Smith eSubmit"
        dal.UpdateEVendor(vendor)
        Assert.Equal("Debit", dal.GetEVendorByCode("SMT").PaymentType)
        ' A vendor counts as used only once a package row carries its EVendorID, which the seeded
        ' package below supplies.
        Assert.False(dal.IsVendorUsedInAnyPackages(vendor.EVendorID))
        _Add(New EPackageEntity With {.PackageNumber = "VP-1", .GovToGovePackageFileName = "none", .EVendorID = vendor.EVendorID})
        Assert.True(dal.IsVendorUsedInAnyPackages(vendor.EVendorID))

        ' A second vendor is added only to be deleted, and its code must then fail
        ' IsEVendorCodeValid.
        Dim unused As New EVendor With {.CustomerID = customer.CustomerId, .VendorCode = "OLD", .VendorName = "Old", .Username = "old", .Password = "x", .PaymentType = "Charge"}
        dal.AddEVendor(unused)
        dal.DeleteEVendor(unused.EVendorID)
        Assert.False(dal.IsEVendorCodeValid("OLD"))
    End Sub

    <Fact>
    Public Sub RejectionReasonsAreListedBySortWithInactiveOnRequest()
        Dim dal As New ERecordingDal(ConnectionString)
        ' Sort orders are given out of insertion order (20, 10, 30) so the listing must sort them
        ' rather than keep insertion order.
        Dim legible As New ERejectionReason With {.Reason = "Not legible", .SortOrder = 20, .Active = True}
        Dim fee As New ERejectionReason With {.Reason = "Fee short", .SortOrder = 10, .Active = True}
        Dim old As New ERejectionReason With {.Reason = "Old form", .SortOrder = 30, .Active = False}
        dal.AddERejectionReason(legible)
        dal.AddERejectionReason(fee)
        dal.AddERejectionReason(old)
        ' This row is seeded straight into the store without setting Active, bypassing
        ' AddERejectionReason; the next assert expects it in the default, active-only listing, so
        ' a reason without an active flag is treated as active.
        Dim unset As New ERejectionReasonEntity With {.Reason = "No active flag", .SortOrder = 40}
        _Add(unset)

        Dim active = dal.GetERejectionReasons(New ERejectionReasonCriteria)
        ' Worked through: the inactive "Old form" (30) is left out, and the rest come back by
        ' SortOrder as 10, 20, 40.
        Assert.Equal({"Fee short", "Not legible", "No active flag"}, active.Select(Function(r) r.Reason))
        ' With IncludeInactive all four reasons are returned; no other fact adds rejection
        ' reasons, so the exact count holds.
        Assert.Equal(4, dal.GetERejectionReasons(New ERejectionReasonCriteria With {.IncludeInactive = True}).Count)
        ' Sort 10 belongs to "Fee short", so it counts as used when asked on behalf of "Not
        ' legible" but not when the id being excluded is that of "Fee short" itself.
        Assert.True(dal.IsRejectionReasonSortUsed(10, legible.ERejectionReasonId))
        Assert.False(dal.IsRejectionReasonSortUsed(10, fee.ERejectionReasonId))

        old.Active = True
        dal.UpdateERejectionReason(old)
        Assert.Contains(dal.GetERejectionReasons(New ERejectionReasonCriteria), Function(r) r.Reason = "Old form")
        Assert.False(dal.IsERejectionReasonUsedOnEPackage(fee.ERejectionReasonId))
        ' EPackageId 1 is an arbitrary package; only the link from the rejection row to the reason
        ' matters for the check that follows.
        dal.AddEPackageRejection(New EPackageRejectionEntity With {.EPackageId = 1, .DocumentSequence = 1, .ERejectionReasonId = fee.ERejectionReasonId, .ERejectionText = "Fee short"})
        Assert.True(dal.IsERejectionReasonUsedOnEPackage(fee.ERejectionReasonId))
        ' Deleting the reason removes it from the store, not just from the active listing, since
        ' it is missing even with IncludeInactive.
        dal.DeleteERejectionReason(old.ERejectionReasonId)
        Assert.DoesNotContain(dal.GetERejectionReasons(New ERejectionReasonCriteria With {.IncludeInactive = True}), Function(r) r.Reason = "Old form")
    End Sub

    <Fact>
    Public Sub PackageRejectionsAndLookupsFindPackagesDocumentsAndRejectingUser()
        Dim vendor As New EVendorEntity With {.VendorCode = "PKV", .VendorName = "Package Vendor", .Username = "pkv", .Password = "x", .PaymentType = "Charge"}
        _Add(vendor)
        ' StatusID 4 marks the rejected package and 1 the resubmission; both share workflow task
        ' 77 so the pending-task count below can tell the statuses apart.
        Dim rejected As New EPackageEntity With {.PackageNumber = "PK-100", .GovToGovePackageFileName = "none", .EVendorID = vendor.EVendorID, .StatusID = 4, .WorkflowTaskID = 77}
        Dim resubmitted As New EPackageEntity With {.PackageNumber = "PK-101", .GovToGovePackageFileName = "none", .EVendorID = vendor.EVendorID, .StatusID = 1, .WorkflowTaskID = 77, .PriorPackageNumber = "PK-100"}
        Dim user As New UserEntity With {.UserName = "clerk1", .FullName = "Clerk One", .Password = "x"}
        _Add(rejected, resubmitted, user)
        ' The history row with status 4 supplies the rejection's user, date and details that
        ' GetRejectedByUser and GetPriorPackageListing read back.
        _Add(New EPackageHistoryEntity With {.ePackageID = rejected.EPackageID, .UserID = user.UserId, .StatusID = 4, .DateTime = #2024-05-02 10:00:00#, .Details = "See notes", .Title = "Rejected"},
             New EPackageDocumentEntity With {.EPackageID = resubmitted.EPackageID, .DocumentSequence = 2, .DocumentID = 9301})
        Dim dal As New ERecordingDal(ConnectionString)
        dal.AddEPackageRejection(New EPackageRejectionEntity With {.EPackageId = rejected.EPackageID, .DocumentSequence = 1, .ERejectionText = "Fee short"})
        ' No DocumentSequence is set here, so this package-level rejection comes back with
        ' sequence 0.
        dal.AddEPackageRejection(New EPackageRejectionEntity With {.EPackageId = rejected.EPackageID, .ERejectionText = "Package incomplete"})

        ' The prior rejection is found by following PriorPackageNumber from the resubmitted
        ' package back to "PK-100".
        Assert.Equal("PK-100", dal.GetPriorRejection("PK-101"))
        Assert.Equal("clerk1", dal.GetRejectedByUser(rejected.EPackageID))
        Dim prior = dal.GetPriorPackageListing("PK-100")
        Assert.Equal(#2024-05-02 10:00:00#, prior.RejectedOn)
        Assert.Equal("See notes", prior.Details)
        ' Each rejection is turned into a "sequence reason" string and sorted descending so the
        ' check does not depend on store order: "1 Fee short" sorts ahead of "0 Package
        ' incomplete" because '1' is greater than '0'.
        Assert.Equal({"1 Fee short", "0 Package incomplete"}, prior.QDocumentRejections.AsEnumerable().Select(Function(r) r.DocumentSequence & " " & r.RejectedReason).OrderByDescending(Function(s) s))
        ' CLng is needed because this lookup returns a Long while EPackageID is compared as a
        ' different numeric type.
        Assert.Equal(CLng(resubmitted.EPackageID), dal.GetEPackageIDFromNumberAndVendor("PK-101", vendor.EVendorID))
        ' Here the package is found by number and vendor code, not vendor id.
        Assert.Equal(resubmitted.EPackageID, dal.GetPackageId("PK-101", "PKV"))
        ' Document 9301 is found from the package id together with document sequence 2 on the
        ' seeded package-document row.
        Assert.Equal(9301, dal.GetDocumentId(resubmitted.EPackageID, 2))

        ' Only the status-1 package on task 77 counts as pending; the status-4 package does not,
        ' and moving the resubmission to status 2 drops the count to 0.
        Assert.Equal(1, dal.GetPendingTaskCount(77))
        dal.UpdatePackageStatus(resubmitted.EPackageID, 2)
        Assert.Equal(0, dal.GetPendingTaskCount(77))
        ' A fresh context reads the row back so the checks see what was saved, not the objects
        ' held by this test.
        dal.UpdateG2GFields("PK-101", vendor.EVendorID, "original.pdf")
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim package = ctx.EPackageEntities.Single(Function(p) p.EPackageID = resubmitted.EPackageID)
            Assert.True(package.IsGovToGov)
            Assert.Equal("original.pdf", package.GovToGovePackageFileName)
        End Using
    End Sub

    <Fact>
    Public Sub PackageImagesGiveUserAddedPagesAndAreRemovedButForNewPackages()
        ' Vendor 5 is only a value both packages share; the image lookup below must be given the
        ' same vendor id to find them.
        Dim newPackage As New EPackageEntity With {.PackageNumber = "IM-1", .GovToGovePackageFileName = "none", .EVendorID = 5, .StatusID = 1}
        Dim donePackage As New EPackageEntity With {.PackageNumber = "IM-2", .GovToGovePackageFileName = "none", .EVendorID = 5, .StatusID = 3}
        _Add(newPackage, donePackage)
        _Add(New EPackageImageEntity With {.EPackageId = newPackage.EPackageID, .DocumentSequence = 1, .ImageType = eRecordingImageTypes.Original, .Image = {1}, .UserAddedPages = "3,4"},
             New EPackageImageEntity With {.EPackageId = donePackage.EPackageID, .DocumentSequence = 1, .ImageType = eRecordingImageTypes.Original, .Image = {2}, .UserAddedPages = "1"})
        Dim dal As New ERecordingDal(ConnectionString)
        Assert.Equal("3,4", dal.GetUserAddedPagesForDocument("IM-1", 1, eRecordingImageTypes.Original, 5))

        ' With True, images are removed only from packages that are not new: the status-1 package
        ' keeps its image while the status-3 package loses its own.
        dal.RemovePackageImages("IM-1", True)
        dal.RemovePackageImages("IM-2", True)
        Assert.NotNull(dal.GetUserAddedPagesForDocument("IM-1", 1, eRecordingImageTypes.Original, 5))
        Assert.Null(dal.GetUserAddedPagesForDocument("IM-2", 1, eRecordingImageTypes.Original, 5))
        ' With False, the new package's images are removed as well.
        dal.RemovePackageImages("IM-1", False)
        Assert.Null(dal.GetUserAddedPagesForDocument("IM-1", 1, eRecordingImageTypes.Original, 5))
    End Sub

    <Fact>
    Public Sub TemporaryFieldsAreSavedPerFieldType()
        ' A second field type is built from the enum's underlying value 2 so that two distinct
        ' types can be saved for the same document.
        Const otherType As ERecordingDocTempFieldTypes = CType(2, ERecordingDocTempFieldTypes)
        ' The field-type rows are seeded first so the temporary fields saved below have types to
        ' point at.
        _Add(New ERecordingDocTempFieldTypeEntity With {.ERecordingDocTempFieldID = ERecordingDocTempFieldTypes.InternalNotes, .FieldName = "InternalNotes"},
             New ERecordingDocTempFieldTypeEntity With {.ERecordingDocTempFieldID = otherType, .FieldName = "Other"})
        Dim dal As New ERecordingDal(ConnectionString)
        dal.SaveTemporaryERecordingDocumentField(New TemporaryERecordingDocumentFieldEntity With {.EPackageId = 61, .SequenceNumber = 1, .ERecordingDocTempFieldID = ERecordingDocTempFieldTypes.InternalNotes, .FieldValue = "call submitter"})
        dal.SaveTemporaryERecordingDocumentField(New TemporaryERecordingDocumentFieldEntity With {.EPackageId = 61, .SequenceNumber = 1, .ERecordingDocTempFieldID = otherType, .FieldValue = "other value"})
        ' A second save for the same package, sequence and field type replaces the earlier value:
        ' the read below returns "called", not "call submitter", while the other type's value
        ' stays.
        dal.SaveTemporaryERecordingDocumentField(New TemporaryERecordingDocumentFieldEntity With {.EPackageId = 61, .SequenceNumber = 1, .ERecordingDocTempFieldID = ERecordingDocTempFieldTypes.InternalNotes, .FieldValue = "called"})

        Assert.Equal("called", dal.GetTempERecordingDocumentField(61, 1, ERecordingDocTempFieldTypes.InternalNotes).FieldValue)
        Assert.Equal("other value", dal.GetTempERecordingDocumentField(61, 1, otherType).FieldValue)
        ' A sequence with no saved field gives Nothing rather than an empty entity.
        Assert.Null(dal.GetTempERecordingDocumentField(61, 2, ERecordingDocTempFieldTypes.InternalNotes))
    End Sub

    <Fact>
    Public Sub ReceiptDetailLogIsWritten()
        ' VB needs Call to invoke a method directly on a New expression without keeping the
        ' object.
        Call New EventLogReceiptDetailsDal(ConnectionString).InsertLog(New EventLogReceiptDetailsEntity With {.OldValue = "10.00", .NewValue = "12.00", .ReceiptItemID = 88})
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Equal("12.00", ctx.EventLogReceiptDetailsEntities.Single(Function(e) e.ReceiptItemID = 88).NewValue)
        End Using
    End Sub

    <Fact>
    Public Sub GrantorGranteeExportDataHasEachDocumentWithItsPrimaryInstrument()
        Dim deed As New InstrumentEntity With {.Name = "DEED", .Code = "GGD"}
        Dim mortgage As New InstrumentEntity With {.Name = "MORTGAGE", .Code = "GGM"}
        _Add(deed, mortgage)
        Dim first = _Document("GG-1", #2024-01-05#)
        Dim second = _Document("GG-2", #2024-01-06#)
        Dim other = _Document("GG-3")
        ' The first document has a primary deed and a non-primary mortgage, the second a primary
        ' mortgage, and the third a deed but is not asked for.
        _Add(New DocumentInstrumentEntity With {.DocumentId = first.DocumentId, .InstrumentId = deed.InstrumentId, .IsPrimary = True},
             New DocumentInstrumentEntity With {.DocumentId = first.DocumentId, .InstrumentId = mortgage.InstrumentId, .IsPrimary = False},
             New DocumentInstrumentEntity With {.DocumentId = second.DocumentId, .InstrumentId = mortgage.InstrumentId, .IsPrimary = True},
             New DocumentInstrumentEntity With {.DocumentId = other.DocumentId, .InstrumentId = deed.InstrumentId, .IsPrimary = True})

        ' Only the two listed ids are exported, and rows are sorted by document number so the
        ' asserts can index them; one row per document with its primary instrument means "GG-1"
        ' comes out as DEED, not MORTGAGE.
        Dim rows = New ExportDal(ConnectionString).GetDataForGrantorGranteeCSVExport(New List(Of Integer) From {first.DocumentId, second.DocumentId}).OrderBy(Function(r) r.DocumentNumber).ToList()
        Assert.Equal({"GG-1 DEED", "GG-2 MORTGAGE"}, rows.Select(Function(r) r.DocumentNumber & " " & r.InstrumentName))
        Assert.Equal(#2024-01-06#, rows(1).RecordDateTime.Value)
        Assert.Equal(second.DocumentId, rows(1).DocumentId)
    End Sub

    <Fact>
    Public Sub HistoricalIndexListingsFormATreeFilteredByCriteria()
        Dim dal As New HistoricalIndexDal(ConnectionString)
        Dim top As New HistoricalIndexListingEntity With {.Name = "Plats"}
        ' AddListing sets the new listing's id and, as the first assert after the adds checks, its
        ' LastModifiedDateTime.
        dal.AddListing(top)
        Dim child As New HistoricalIndexListingEntity With {.Name = "Plat Book A", .ParentId = top.HistoricalIndexListingId}
        Dim hidden As New HistoricalIndexListingEntity With {.Name = "Sealed", .ParentId = top.HistoricalIndexListingId, .Restricted = True}
        dal.AddListing(child)
        dal.AddListing(hidden)

        Assert.NotNull(dal.GetListingEntity(child.HistoricalIndexListingId).LastModifiedDateTime)
        Assert.Equal("Plats", dal.GetHistoricalIndexName(top.HistoricalIndexListingId))
        Assert.Equal(top.HistoricalIndexListingId, dal.GetParentId(child.HistoricalIndexListingId))
        ' Contains is used because other facts also add top-level listings to the shared store.
        Assert.Contains(dal.GetHistoricalIndexEntities(New HistoricalIndexCriteria With {.OnlyTopLevelItems = True}), Function(l) l.Name = "Plats")
        ' A parent filter alone leaves out restricted children, so "Sealed" is missing until
        ' IncludeRestricted is set.
        Dim children = dal.GetHistoricalIndexEntities(New HistoricalIndexCriteria With {.ParentIdFilter = top.HistoricalIndexListingId})
        Assert.Equal({"Plat Book A"}, children.Select(Function(l) l.Name))
        Assert.Equal(2, dal.GetHistoricalIndexEntities(New HistoricalIndexCriteria With {.ParentIdFilter = top.HistoricalIndexListingId, .IncludeRestricted = True}).Count)
        ' Arguments are parent, an id to exclude and the name: with 0 the sibling "Sealed" is
        ' found, and excluding its own id makes the name free, so renaming a listing to its
        ' current name is allowed.
        Assert.True(dal.IsNameUsed(top.HistoricalIndexListingId, 0, "Sealed"))
        Assert.False(dal.IsNameUsed(top.HistoricalIndexListingId, hidden.HistoricalIndexListingId, "Sealed"))

        dal.UpdateRestrictedFlag(hidden.HistoricalIndexListingId, False)
        dal.UpdateRemovedFlag(child.HistoricalIndexListingId, True)
        dal.UpdateHistoricalIndexItemName(child.HistoricalIndexListingId, "Plat Book 1")
        ' After unrestricting "Sealed" and marking "Plat Book A" removed, the plain parent filter
        ' returns 2, so the removed flag does not hide a listing from this query.
        Assert.Equal(2, dal.GetHistoricalIndexEntities(New HistoricalIndexCriteria With {.ParentIdFilter = top.HistoricalIndexListingId}).Count)
        Dim renamed = dal.GetListingEntity(child.HistoricalIndexListingId)
        Assert.Equal("Plat Book 1", renamed.Name)
        Assert.True(renamed.Removed.Value)
        renamed.Name = "Plat Book I"
        dal.UpdateListing(renamed)
        Assert.Equal("Plat Book I", dal.GetHistoricalIndexName(child.HistoricalIndexListingId))
        ' Other facts add listings to the same store, so only a lower bound of the three added
        ' here is checked.
        Assert.True(dal.GetListingsCount() >= 3)
    End Sub

    <Fact>
    Public Sub HistoricalIndexImagesAreKeptInPageOrderPerListing()
        Dim dal As New HistoricalIndexDal(ConnectionString)
        Dim listing As New HistoricalIndexListingEntity With {.Name = "Maps"}
        dal.AddListing(listing)
        Dim page2 As New HistoricalIndexImageEntity With {.HistoricalIndexListingId = listing.HistoricalIndexListingId, .PageNumber = 2, .RelativePath = "hi", .FileName = "m2.tif"}
        Dim page1 As New HistoricalIndexImageEntity With {.HistoricalIndexListingId = listing.HistoricalIndexListingId, .PageNumber = 1, .RelativePath = "hi", .FileName = "m1.tif"}
        ' Page 2 is added before page 1 so both image queries must return them in page order.
        dal.AddImage(page2)
        dal.AddImage(page1)

        Assert.Equal({"m1.tif", "m2.tif"}, dal.GetImagesByParent(listing.HistoricalIndexListingId).Select(Function(i) i.FileName))
        Assert.Equal({"m1.tif", "m2.tif"}, dal.GetImagesByHistoricalIndex(listing.HistoricalIndexListingId).Select(Function(i) i.FileName))
        page2.FileName = "m2b.tif"
        dal.UpdateImage(page2)
        Assert.Equal("m2b.tif", dal.GetImageEntity(page2.HistoricalIndexImageId).FileName)
        ' The count is taken before the delete so the check holds whatever images other facts have
        ' added; it also shows GetImagesCount and GetImages agree.
        Dim count = dal.GetImagesCount()
        dal.DeleteImage(page1)
        Assert.Equal(count - 1, dal.GetImages().Count)
        Assert.Equal({"m2b.tif"}, dal.GetImagesByParent(listing.HistoricalIndexListingId).Select(Function(i) i.FileName))
    End Sub

    <Fact>
    Public Sub ImageRowsAreKeptAndFoundByDocumentAndPath()
        ' AddImageEntityAndIncrementDocumentPages is left out: the in-memory store (Effort 1.1.4)
        ' hangs on a query after SaveChanges inside Database.BeginTransaction.
        _Add(New ImageTypeEntity With {.ImageTypeId = 2, .Name = "Private"}, New ImageTypeEntity With {.ImageTypeId = 3, .Name = "Extra"})
        Dim document = _Document("IMG-1")
        Dim otherDocument = _Document("IMG-2")
        Dim dal As New ImageDal(ConnectionString)
        dal.AddImageEntity(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 1, .RelativePath = "img\2024", .Filename = "p1.tif"})
        dal.AddImageEntity(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 2, .ImageTypeId = 3, .RelativePath = "img\2024", .Filename = "p2.tif"})
        ' Page 0 is given type 2 and lives under a different path, so it tests ordering, the
        ' private flag and the move by path in one row.
        dal.AddImageEntity(New ImageEntity With {.DocumentId = document.DocumentId, .PageNumber = 0, .ImageTypeId = 2, .RelativePath = "img\2023", .Filename = "p0.tif"})
        dal.AddImageEntity(New ImageEntity With {.DocumentId = otherDocument.DocumentId, .PageNumber = 1, .RelativePath = "img\2024", .Filename = "q1.tif"})

        Assert.Equal(3, dal.GetImagesByDocumentId(document.DocumentId).Count)
        Assert.Equal(4, dal.GetImagesForDocuments(New List(Of Integer) From {document.DocumentId, otherDocument.DocumentId}).Count)
        Dim print = dal.GetPrintImageInfosForDocument(document.DocumentId)
        ' Print infos come back by page number, 0, 1, 2, whatever the insert order; page 0 is
        ' flagged private by type 2, page 2 extra by type 3, and page 1 with no type is neither.
        Assert.Equal({"p0.tif", "p1.tif", "p2.tif"}, print.Select(Function(p) p.FileName))
        Assert.True(print(0).IsPrivate)
        Assert.True(print(2).IsExtra)
        Assert.False(print(1).IsExtra Or print(1).IsPrivate)
        Assert.Contains(dal.GetImageTypeEntities(), Function(t) t.Name = "Extra")

        ' Only page 0 was stored under "img\2023", so Single finds it.
        Dim moved = dal.GetImagesByPath("img\2023").Single()
        dal.UpdateImageFileAndPath(moved.ImageId, "img\2024", "p0b.tif")
        Assert.Equal("p0b.tif", dal.GetImageEntity(moved.ImageId).Filename)
        ' After the move all four rows share "img\2024" and "p0b.tif" is expected first although
        ' it was added third, so this query orders its results rather than returning insertion
        ' order.
        Assert.Equal({"p0b.tif", "p1.tif", "p2.tif", "q1.tif"}, dal.GetImagesByPath("img\2024").Select(Function(i) i.Filename))
        ' Only the image for page 2 of the document is touched, and it is read back to confirm its
        ' LastModified is set.
        dal.UpdateLastModifiedDateToNow(document.DocumentId, 2)
        Dim page2 = dal.GetImageEntitiesForDocument(document.DocumentId).Single(Function(i) i.PageNumber = 2)
        Assert.NotNull(page2.LastModified)
        page2.Filename = "p2b.tif"
        dal.UpdateImage(page2)
        Assert.Equal("p2b.tif", dal.GetImageEntity(page2.ImageId).Filename)
    End Sub

    <Fact>
    Public Sub InstrumentsAreFoundByNameWhateverItsCase()
        Dim dal As New InstrumentDal(ConnectionString)
        Dim instrument As New InstrumentEntity With {.Name = "Quitclaim Deed", .Code = "QCD", .IsDocumentType = True, .Active = True, .ExportToiDoc = True, .ERecord = True}
        dal.AddInstrument(instrument)

        ' The name is passed in upper case and still matches "Quitclaim Deed", so the lookup
        ' ignores case; an unknown name gives Nothing.
        Assert.Equal(instrument.InstrumentId, dal.GetInstrumentByName("QUITCLAIM DEED").InstrumentId)
        Assert.Null(dal.GetInstrumentByName("Warranty Deed"))
        Assert.Equal(instrument.InstrumentId, dal.GetInstrumentId("Quitclaim Deed"))
        Assert.Null(dal.GetInstrumentId("Nothing Such"))
        Assert.Equal("Quitclaim Deed", dal.GetInstrumentName("QCD"))
        Assert.True(dal.IsInstrumentNameUsed("Quitclaim Deed", 0))
        ' As with the vendor checks, passing the instrument's own id excludes it, so its code does
        ' not count as used by itself.
        Assert.False(dal.IsInstrumentCodeUsed("QCD", instrument.InstrumentId))
        ' ERecord is set on the instrument, which is what the e-recording validity check on its
        ' code relies on here.
        Assert.True(dal.IsInstrumentCodeValidERecordingInstrument("QCD"))
        Assert.True(dal.IsInstrumentDocumentType(instrument.InstrumentId))
        Assert.True(dal.IsInstrumentFlaggedForIDoc(instrument.InstrumentId))
        ' A lower bound again, because the store is shared with other facts that add instruments.
        Assert.True(dal.GetInstrumentCount() >= 1)
        Assert.Contains(dal.GetInstrumentsForDocumentAPI(), Function(i) i.Code = "QCD" AndAlso i.Name = "Quitclaim Deed")
        dal.DeleteInstrument(instrument.InstrumentId)
        Assert.Null(dal.GetInstrumentId("Quitclaim Deed"))
    End Sub

    <Fact>
    Public Sub InstrumentLinksToDepartmentsGroupsBookTypesAndFormsAreKept()
        Dim bookType As New BookTypeEntity With {.TypeName = "Deeds", .AutoBookEnabled = True}
        Dim group As New InstrumentGroupEntity With {.Name = "Conveyances"}
        Dim form As New ReportDefinitionEntity With {.Name = "Receipt A", .ReportType = ReportTypes.Receipt}
        Dim certificate As New ReportDefinitionEntity With {.Name = "Certificate", .ReportType = ReportTypes.titlecertificate}
        _Add(bookType, group, form, certificate)
        Dim dal As New InstrumentDal(ConnectionString)
        Dim lease As New InstrumentEntity With {.Name = "Lease", .Code = "LSE", .IsDocumentType = True, .Active = True}
        Dim plat As New InstrumentEntity With {.Name = "Plat", .Code = "PLT", .IsDocumentType = False, .Active = True}
        dal.AddInstrument(lease)
        dal.AddInstrument(plat)

        ' The instrument is loaded with True and its department and group collections are then
        ' edited, so UpdateInstrument must save the added link rows along with the Party1 change.
        Dim loaded = dal.GetInstrumentEntity(lease.InstrumentId, True)
        loaded.DepartmentInstruments.Add(New DepartmentInstrumentEntity With {.DepartmentId = 91, .InstrumentID = lease.InstrumentId, .FeeStructureID = 5})
        loaded.InstrumentGroups.Add(New InstrumentGroupInstrumentEntity With {.InstrumentGroupId = group.InstrumentGroupId, .InstrumentId = lease.InstrumentId})
        loaded.Party1 = "Lessor"
        dal.UpdateInstrument(loaded)
        ' Plat has no department link yet; later asserts list it for department 91 and leave it
        ' out of fee structure 5, so this call creates the link with fee structure 6 when none
        ' exists.
        dal.UpdateDepartmentInstrumentFeeStructureId(91, plat.InstrumentId, 6)
        loaded = dal.GetInstrumentEntity(lease.InstrumentId, True)
        Assert.Equal("Lessor", loaded.Party1)
        Assert.Equal(group.InstrumentGroupId, loaded.InstrumentGroups.Single().InstrumentGroupId)

        ' Selection items for department 91 come back sorted by name.
        Assert.Equal({"Lease", "Plat"}, dal.GetInstrumentsForSelection(New InstrumentCriteria With {.DepartmentFilters = New List(Of Integer) From {91}}).Select(Function(i) i.DisplayText))
        ' The group filter keeps the name order.
        Dim easement As New InstrumentEntity With {.Name = "Easement", .Code = "ESM", .Active = True}
        ' Easement is seeded directly and tied to the group so the group filter has two members to
        ' order.
        _Add(easement)
        _Add(New InstrumentGroupInstrumentEntity With {.InstrumentGroupId = group.InstrumentGroupId, .InstrumentId = easement.InstrumentId})
        Assert.Equal({"Easement", "Lease"}, dal.GetInstrumentsForSelection(New InstrumentCriteria With {.InstrumentGroupFilter = group.InstrumentGroupId}).Select(Function(i) i.DisplayText))
        Assert.Contains(dal.GetInstrumentGroupComboBoxItems(), Function(i) i.DisplayText = "Conveyances")
        ' Only Lease has fee structure 5 in department 91; Plat was given 6 above.
        Assert.Equal({"Lease"}, dal.GetFeeStructureDepartmentInstruments(5, 91).Select(Function(d) d.InstrumentName))
        Assert.Equal({lease.InstrumentId, plat.InstrumentId}, dal.GetInstrumentIdsForDepartments(New List(Of Integer) From {91}).OrderBy(Function(i) i))
        ' The link ids are taken from the entity loaded after the update, which holds the saved
        ' link rows.
        dal.DeleteInstrumentGroupInstrument(loaded.InstrumentGroups.Single().InstrumentGroupInstrumentId)
        dal.DeleteDepartmentInstrument(loaded.DepartmentInstruments.Single().DepartmentInstrumentId)
        Assert.Equal({plat.InstrumentId}, dal.GetInstrumentIdsForDepartments(New List(Of Integer) From {91}))
        ' Clearing Plat's department links leaves department 91 with no instruments.
        dal.DeleteDepartmentInstrumentsForInstrument(plat.InstrumentId)
        Assert.Empty(dal.GetInstrumentIdsForDepartments(New List(Of Integer) From {91}))

        dal.UpdateBookTypeID(lease.InstrumentId, bookType.BookTypeId)
        dal.UpdateFieldGroupId(lease.InstrumentId, 12)
        ' Auto-book follows the book type assigned just above, whose AutoBookEnabled is True.
        Assert.True(dal.DoesInstrumentUseAutoBook(lease.InstrumentId))
        Assert.Equal({lease.InstrumentId}, dal.GetInstrumentIDsAssciatedToBookType(bookType.BookTypeId))
        Assert.Equal({lease.InstrumentId}, dal.GetInstrumentIDsAssciatedToCustomFieldGroup(12))
        Assert.Equal(bookType.BookTypeId, dal.GetBookTypeAssociatedInstrumentsList().Single(Function(a) a.InstrumentID = lease.InstrumentId).AssociatedObjectId)
        Assert.Equal(12, dal.GetCustomFieldGroupAssociatedInstrumentsList().Single(Function(a) a.InstrumentID = lease.InstrumentId).AssociatedObjectId)
        ' Plat is not a document type, so OnlyDocumentItems keeps the book-type filter to Lease
        ' even before any check on its book type.
        Assert.Equal({"Lease"}, dal.GetInstrumentsForSelection(New InstrumentCriteria With {.BookTypeFilter = bookType.BookTypeId, .OnlyDocumentItems = True}).Select(Function(i) i.DisplayText))
        ' The book-type link is cleared for every instrument of that type, while the field group
        ' is cleared per instrument; both lists must then be empty.
        dal.SetBookTypeIDToNullForBookType(bookType.BookTypeId)
        dal.ClearFieldGroupId(lease.InstrumentId)
        Assert.Empty(dal.GetInstrumentIDsAssciatedToBookType(bookType.BookTypeId))
        Assert.Empty(dal.GetInstrumentIDsAssciatedToCustomFieldGroup(12))

        ' Each report type holds its own report definition per instrument, so setting the receipt
        ' form does not replace the title certificate.
        dal.UpdateInstrumentTypeReportDefinition(lease.InstrumentId, ReportTypes.Receipt, form.ReportDefinitionId)
        dal.UpdateInstrumentTypeReportDefinition(lease.InstrumentId, ReportTypes.titlecertificate, certificate.ReportDefinitionId)
        Assert.Equal(form.ReportDefinitionId, dal.GetReportDefinitionIdForInstrumentTypeAndReportType(lease.InstrumentId, ReportTypes.Receipt))
        ' Report names come back in name order, so "Certificate" precedes "Receipt A".
        Assert.Equal({"Certificate", "Receipt A"}, dal.GetReportDefinitionsForInstrumentType(lease.InstrumentId).Select(Function(r) r.ReportName))
        Assert.Equal(ReportTypes.titlecertificate, dal.GetInstrumentFormsForInstrumentAndReportType(New List(Of Integer) From {lease.InstrumentId}, ReportTypes.titlecertificate).Single().ReportyType)
        ' Passing Nothing clears the receipt form, leaving only the title certificate, whose enum
        ' value the last assert expects as 2.
        dal.UpdateInstrumentTypeReportDefinition(lease.InstrumentId, ReportTypes.Receipt, Nothing)
        Assert.Equal({2}, dal.GetInstrumentFormsForInstrumentType(lease.InstrumentId).Select(Function(f) CInt(f.ReportyType)))
    End Sub

    <Fact>
    Public Sub InstrumentUsesAndDropDownsComeFromDocumentsAndReceipts()
        Dim dal As New InstrumentDal(ConnectionString)
        Dim judgment As New InstrumentEntity With {.Name = "Judgment", .Code = "JDG"}
        dal.AddInstrument(judgment)
        Assert.False(dal.IsInstrumentAssociatedWithDocuments(judgment.InstrumentId))
        Dim document = _Document("DD-1")
        ' Books are B2, B1, B2 and volumes V9, a blank and V1; the drop-downs below are expected
        ' to drop duplicates and the blank and to sort, giving B1, B2 and V1, V9.
        _Add(New DocumentInstrumentEntity With {.DocumentId = document.DocumentId, .InstrumentId = judgment.InstrumentId, .IsPrimary = True, .Book = "B2", .VolCert = "V9"},
             New DocumentInstrumentEntity With {.DocumentId = document.DocumentId, .InstrumentId = judgment.InstrumentId, .Book = "B1", .VolCert = " "},
             New DocumentInstrumentEntity With {.DocumentId = document.DocumentId, .InstrumentId = judgment.InstrumentId, .Book = "B2", .VolCert = "V1"},
             New ReceiptItemEntity With {.InstrumentId = judgment.InstrumentId, .DocumentId = document.DocumentId})

        Assert.True(dal.IsInstrumentAssociatedWithDocuments(judgment.InstrumentId))
        Assert.True(dal.IsInstrumentAssociatedWithReceipts(judgment.InstrumentId))
        Assert.Equal({"B1", "B2"}, dal.GetBooksForDropDown())
        Assert.Equal({"V1", "V9"}, dal.GetVolumesForDropDown())
        ' A single "Judgment" is not a duplicate; adding a second instrument with that name under
        ' another code makes it one.
        Assert.Empty(dal.GetDuplicatedInstrumentNames().Where(Function(n) n = "Judgment"))
        dal.AddInstrument(New InstrumentEntity With {.Name = "Judgment", .Code = "JDG2"})
        Assert.Contains("Judgment", dal.GetDuplicatedInstrumentNames())
    End Sub

End Class
