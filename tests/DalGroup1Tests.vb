Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Entities.DocuproAuditing
Imports DocuProCommon.POCO
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The first group of DALs (accounts, auditing, book vault, collateral, custom fields, document
''' classes) and the departments and book types DALs, each job through the DAL as the processors
''' call it, on in-memory stores of this class's own. Business registrations, checkouts, dashboards and the
''' products database are tested through their processors (ProcessorsGroup4Tests).
''' </summary>
Public Class DalGroup1Tests

    ''' <summary>
    ''' Effort keeps an in-memory database with IsTransient=false under its InstanceId, so every
    ''' connection opened with this string reaches the same store, and the facts in this class see
    ''' one another's rows. Each fact therefore uses its own document ids (74xx, 75xx) and names, so
    ''' its Single and Empty checks stay true whatever order the facts run in.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup1Tests"
    ''' <summary>
    ''' A second InstanceId keeps the auditing model in its own store, apart from the main one, as
    ''' the two data contexts need.
    ''' </summary>
    Private Const AuditingConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup1TestsAuditing"

    ''' <summary>
    ''' The shared constructor runs once, before the first fact of the class. It hands both contexts
    ''' to TestStore so the two stores are set up before any DAL opens a connection on these
    ''' strings.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString), New DocuproAuditingDataContext(AuditingConnectionString))
    End Sub

    ''' <summary>
    ''' Rows go to the main store only; audit rows are added through their own context. A row that
    ''' needs another row's key is passed in a later call, after the earlier call has set that key
    ''' on the object.
    ''' </summary>
    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    <Fact>
    Public Sub AccountsAndGroupsAreKeptAndListed()
        Dim dal As New AccountDal(ConnectionString)
        Dim group As New AccountGroup With {.Description = "Operating funds", .ReportName = "Operating", .SortOrder = 1}
        ' AddAccountGroup must set group.AccountGroupId, because the next line links Rent to the
        ' group through it.
        dal.AddAccountGroup(group)
        Dim rent As New Account With {.Name = "Rent", .AccountNumber = "100-1", .RevenueAccountType = 2, .SortOrder = 1, .Active = True, .AccountGroupId = group.AccountGroupId}
        Dim postage As New Account With {.Name = "Postage", .AccountNumber = "100-2", .RevenueAccountType = 1, .SortOrder = 2, .Active = False}
        dal.AddAccount(rent)
        dal.AddAccount(postage)

        ' The second argument is an account to ignore. Rent's name counts as used when the check
        ' is for Postage, but not when the check is for Rent itself.
        Assert.True(dal.IsAccountNameUsed("Rent", postage.AccountId))
        Assert.False(dal.IsAccountNameUsed("Rent", rent.AccountId))
        ' IncludeInactive brings in Postage, which is not active. IncludeAccountGroupInName adds
        ' the group's ReportName ("Operating"), not its Description, in parentheses. Postage has
        ' no group, so its text stays bare.
        Dim items = dal.GetAccountsForSelection(New AccountCriteria With {.IncludeInactive = True, .IncludeAccountGroupInName = True})
        Assert.Contains(items, Function(i) i.DisplayText = "Rent (Operating)" AndAlso i.Value = rent.AccountId)
        Assert.Contains(items, Function(i) i.DisplayText = "Postage")
        ' Postage fails this list twice, as type 1 and as inactive. Rent passes both the type 2
        ' filter and the active-only filter.
        Dim typeTwo = dal.GetAccountsForSelection(New AccountCriteria With {.IncludeInactive = False, .RevenueAccountTypeFilter = 2})
        Assert.DoesNotContain(typeTwo, Function(i) i.Value = postage.AccountId)
        Assert.Contains(typeTwo, Function(i) i.Value = rent.AccountId)
        ' The group reads its accounts back as AssociatedRevenueAccounts, and Rent is the only
        ' account linked to it.
        Assert.Equal("Rent", dal.GetAccountGroup(group.AccountGroupId).AssociatedRevenueAccounts.Single().Name)
        Assert.Equal("Operating", dal.GetAccountGroupNameForAccount(rent.AccountId))

        rent.Name = "Rent and Leases"
        dal.UpdateAccount(rent)
        dal.DeleteAccount(postage.AccountId)
        Dim accounts = dal.GetAccountEntities(New AccountCriteria With {.AccountGroupID = group.AccountGroupId})
        Assert.Equal("Rent and Leases", accounts.Single().Name)
        ' An id of 0 ignores no account, so after the delete no account at all may still be named
        ' Postage.
        Assert.False(dal.IsAccountNameUsed("Postage", 0))
    End Sub

    <Fact>
    Public Sub BookVaultDeletesOneImageOfAnItemWithSeveralPages()
        Dim dal As New BookVaultDal(ConnectionString)
        Dim parent As New BookVaultEntity With {.Name = "Deed Books", .Active = True, .Restricted = False}
        dal.AddBookVault(parent)
        Dim child As New BookVaultEntity With {.Name = "Book 1", .ParentID = parent.BookVaultID, .Active = True, .Restricted = False}
        dal.AddBookVault(child)
        Dim page1 As New BookVaultImageEntity With {.BookVaultID = child.BookVaultID, .PageNumber = 1, .RelativePath = "bv", .FileName = "b1-1.tif"}
        Dim page2 As New BookVaultImageEntity With {.BookVaultID = child.BookVaultID, .PageNumber = 2, .RelativePath = "bv", .FileName = "b1-2.tif"}
        dal.AddBookVaultImage(page1)
        dal.AddBookVaultImage(page2)

        Assert.True(dal.HasActiveChildren(parent.BookVaultID))
        ' Names are checked among the children of the given parent. Nothing as the parent checks
        ' the top-level vaults, where Deed Books sits.
        Assert.True(dal.IsNameUsed(parent.BookVaultID, 0, "Book 1"))
        Assert.True(dal.IsNameUsed(Nothing, 0, "Deed Books"))
        Assert.Equal(child.BookVaultID, dal.GetBookVaultEntities(New BookVaultCriteria With {.ParentIdFilter = parent.BookVaultID}).Single().BookVaultID)
        Dim images = dal.GetImagesByParent(New BookVaultCriteria With {.ParentIdFilter = parent.BookVaultID})
        ' The images are listed through the parent vault, one level above their own book, in page
        ' order.
        Assert.Equal({"b1-1.tif", "b1-2.tif"}, images.Select(Function(i) i.FileName))

        ' Only the first page goes; its sibling page of the same book stays, as the next line
        ' checks.
        dal.DeleteImage(images(0))
        Assert.Equal("b1-2.tif", dal.GetImagesByBookVault(child.BookVaultID).Single().FileName)

        dal.UpdateRestrictedFlag(child.BookVaultID, True)
        ' Once the child book is flagged restricted, its images drop out of the listing by parent,
        ' even though they are not deleted.
        Assert.Empty(dal.GetImagesByParent(New BookVaultCriteria With {.ParentIdFilter = parent.BookVaultID}))
    End Sub

    <Fact>
    Public Sub CollateralAndClassesAreListedForTheGivenDocuments()
        Dim deedClass As New ClassEntity With {.ClassName = "Residential"}
        _Add(deedClass,
             New CollateralEntity With {.DocumentId = 7401, .Year = "2019", .Make = "FORD", .VIN = "1FTEW1E"},
             New CollateralEntity With {.DocumentId = 7402, .Year = "2020", .Make = "DODGE"})
        ' This is a separate call because its rows use the ClassId that the first call gives
        ' deedClass.
        _Add(New DocumentClassEntity With {.DocumentId = 7401, .ClassId = deedClass.ClassId},
             New DocumentClassEntity With {.DocumentId = 7403, .ClassId = deedClass.ClassId})

        ' Only collateral for the listed ids comes back; document 7402's DODGE row is left out.
        Dim collateral = New CollateralInformationDal(ConnectionString).GetCollateralInformationByDocumentId(New List(Of Integer) From {7401})
        Assert.Equal("FORD", collateral.Single().Make)
        Assert.Equal("1FTEW1E", collateral.Single().VIN)
        ' Document 7402 has no class, and 7403 is not asked for, so only 7401's class row matches.
        Dim classes = New DocumentClassDal(ConnectionString).GetClassesByDocumentId(New List(Of Integer) From {7401, 7402})
        Assert.Equal(7401, classes.Single().DocumentId)
        Assert.Equal("Residential", classes.Single().ClassName)
    End Sub

    <Fact>
    Public Sub CustomFieldValuesOfDocumentsLeaveOutBlanks()
        Dim dal As New CustomFieldsDal(ConnectionString)
        Dim group As New CustomFieldGroup With {.GroupName = "Plat details", .TabName = "Plat"}
        dal.AddCustomFieldGroup(group)
        Dim lot As New CustomField With {.FieldGroupId = group.FieldGroupId, .FieldName = "Lot", .FieldType = "Text", .MaxLength = 10}
        Dim block As New CustomField With {.FieldGroupId = group.FieldGroupId, .FieldName = "Block", .FieldType = "Text", .MaxLength = 10}
        dal.AddCustomField(lot)
        dal.AddCustomField(block)
        ' Block's value is only spaces. It counts as a blank to leave out, though its row exists.
        _Add(New InstrumentEntity With {.Name = "PLAT", .Code = "PL", .FieldGroupId = group.FieldGroupId},
             New CustomFieldValueEntity With {.FieldId = lot.CustomFieldId, .DocumentId = 7501, .FieldValue = "12"},
             New CustomFieldValueEntity With {.FieldId = block.CustomFieldId, .DocumentId = 7501, .FieldValue = "  "})

        ' Only Lot comes back for the document, since the blank Block value is dropped.
        Dim values = dal.GetCustomFieldInformationByDocumentId(New List(Of Integer) From {7501})
        Assert.Equal("Lot", values.Single().FieldName)
        Assert.Equal("12", values.Single().FieldValue)
        Dim listed = dal.GetCustomFieldsGroupList().Single(Function(g) g.FieldGroupId = group.FieldGroupId)
        Assert.Equal("PLAT", listed.AssociatedInstruments.Single().InstrumentName)
        ' The group still lists both fields. Blanks are left out only from the values of
        ' documents.
        Assert.Equal(2, listed.Fields.Count)
        Assert.True(dal.IsTabNameUsed("Plat", 0))
        ' A value row made of spaces still marks the field as used on a document.
        Assert.True(dal.IsFieldUsedOnDocument(block.CustomFieldId))
    End Sub

    <Fact>
    Public Sub AuditRecordsAreBrowsedByDateDatabaseAndType()
        Using ctx As New DocuproAuditingDataContext(AuditingConnectionString)
            ' Both DocuPro records are on the Documents table. ann's TypeId 2 record is in
            ' database Other.
            ctx.AuditRecordEntities.Add(New AuditRecordEntity With {.TypeId = 1, .DatabaseName = "DocuPro", .TableName = "Documents", .FieldName = "Notes", .NewValue = "new", .UserName = "ann", .UpdateDate = #2024-01-10#})
            ctx.AuditRecordEntities.Add(New AuditRecordEntity With {.TypeId = 3, .DatabaseName = "DocuPro", .TableName = "Documents", .FieldName = "Notes", .UserName = "bob", .UpdateDate = #2024-01-12#})
            ctx.AuditRecordEntities.Add(New AuditRecordEntity With {.TypeId = 2, .DatabaseName = "Other", .TableName = "Parties", .FieldName = "Name", .UserName = "ann", .UpdateDate = #2024-02-01#})
            ctx.SaveChanges()
        End Using
        Dim dal As New AuditingDal(AuditingConnectionString)

        ' The single expected result is ann's TypeId 1 record. ann's TypeId 2 record is excluded
        ' by database, so bob's TypeId 3 record must fall under the excluded deletes.
        Dim records = dal.GetAuditRecordsFromDatabase(New AuditResultsCriteria With {
            .StartDate = #2024-01-01#, .EndDate = #2024-12-31#, .DatabaseName = "DocuPro", .IncludeInserts = True, .IncludeUpdates = True, .IncludeDeletes = False})
        Assert.Equal("ann", records.Single().UserName)
        ' The range spans every database: the earliest UpdateDate is in DocuPro and the latest is
        ' in Other.
        Dim range = dal.GetAuditRecordRangeFromDatabase()
        Assert.Equal(#2024-01-10#, range.BeginDate)
        Assert.Equal(#2024-02-01#, range.EndDate)
        ' The user list is scoped to DocuPro, distinct and in name order.
        Assert.Equal({"ann", "bob"}, dal.GetUsersForDropdown("DocuPro").Select(Function(i) i.Value))
        ' Database names come out once each and in order, with DocuPro's two records giving one
        ' entry.
        Assert.Equal({"DocuPro", "Other"}, dal.GetDatabasesForDropdown().Select(Function(i) i.DisplayText))
        Assert.Single(dal.GetAuditingResponse(#2024-01-11#, "DocuPro").AuditRecords)
    End Sub

    <Fact>
    Public Sub DepartmentGivesItsNameFeeStructureAndIDocFlag()
        Dim instrument As New InstrumentEntity With {.Name = "COPY", .Code = "CP"}
        Dim recorder As New DepartmentEntity With {.DepartmentName = "Recorder", .ExportToiDoc = True}
        Dim clerk As New DepartmentEntity With {.DepartmentName = "Clerk"}
        Dim feeStructure As New FeeStructureEntity With {.Name = "Public printing", .Active = True}
        ' Keys from this call are used for the link and fee rows in the next one.
        _Add(instrument, recorder, clerk, feeStructure)
        _Add(New DepartmentInstrumentEntity With {.DepartmentId = recorder.DepartmentId, .InstrumentID = instrument.InstrumentId, .FeeStructureID = feeStructure.FeeStructureID},
             New FeeItemEntity With {.FeeStructureId = feeStructure.FeeStructureID, .Name = "Per page", .Formula = "[pages]*0.25", .Active = True},
             New FeeItemEntity With {.FeeStructureId = feeStructure.FeeStructureID, .Name = "Old fee", .Formula = "5", .Active = False})
        Dim dal As New DepartmentDal(ConnectionString)

        Assert.Equal("Recorder", dal.GetDepartmentName(recorder.DepartmentId))
        Dim fees = dal.GetFeeStructureForDepartmentAndInstrument(recorder.DepartmentId, instrument.InstrumentId)
        Assert.Equal("Public printing", fees.Name)
        ' Only the active fee item is returned; the inactive "Old fee" item is left out.
        Assert.Equal("[pages]*0.25", fees.FeeItems.Single().Formula)
        ' The clerk department has no link to the instrument, so no fee structure is found and the
        ' result is Nothing.
        Assert.Null(dal.GetFeeStructureForDepartmentAndInstrument(clerk.DepartmentId, instrument.InstrumentId))
        Assert.True(dal.IsDepartmentFlaggedForIDoc(recorder.DepartmentId))
        Assert.False(dal.IsDepartmentFlaggedForIDoc(clerk.DepartmentId))
    End Sub

    <Fact>
    Public Sub BookTypesAreReadAsTheScreenEditsThem()
        Dim dal As New BookTypeDal(ConnectionString)
        ' Book types exist only in this fact, so before it adds any, no type has AutoBookEnabled.
        Assert.False(dal.HasAnyAutoBook())
        Dim deeds As New BookTypeEntity With {.TypeName = "Deeds", .CurrentBookName = "112", .MaxPagesPerBook = 500, .NextAvailablePage = 46, .IncrementBy = 1, .AutoBookEnabled = True, .AllowOverage = False, .AutoRoll = True, .AllowSpanMultipleBooks = True}
        Dim misc As New BookTypeEntity With {.TypeName = "Miscellaneous", .CurrentBookName = "7"}
        _Add(deeds, misc)
        _Add(New InstrumentEntity With {.Name = "WARRANTY DEED", .Code = "WD", .BookTypeId = deeds.BookTypeId})

        Dim bookType = dal.GetBookType(deeds.BookTypeId)
        Assert.Equal("112", bookType.CurrentBookName)
        ' MaxPagesPerBook comes back as MaxAvailablePages, IncrementBy as IncrementType and
        ' AutoBookEnabled as AutoBook.
        Assert.Equal(500, bookType.MaxAvailablePages)
        Assert.Equal(46, bookType.NextAvailablePage)
        Assert.Equal(1, bookType.IncrementType)
        Assert.True(bookType.AutoBook AndAlso bookType.AutoRoll AndAlso bookType.AllowSpanMultipleBooks)
        Assert.False(bookType.AllowOverage)
        Assert.Equal("WARRANTY DEED", bookType.AssociatedInstruments.Single().InstrumentName)
        ' The combo box items are in name order.
        Assert.Equal({"Deeds", "Miscellaneous"}, dal.GetBookTypeComboBoxItems().Select(Function(i) i.DisplayText))
        ' Miscellaneous never sets AutoBookEnabled, so it reads back as False.
        Assert.False(dal.GetBookTypesList().Single(Function(b) b.TypeName = "Miscellaneous").AutoBook)
        Assert.True(dal.HasAnyAutoBook())
        ' As with accounts, the id passed is the one book type to ignore when checking the name.
        Assert.True(dal.IsBookTypeNameUsed("Deeds", misc.BookTypeId))
        Assert.False(dal.IsBookTypeNameUsed("Deeds", deeds.BookTypeId))
    End Sub

End Class
