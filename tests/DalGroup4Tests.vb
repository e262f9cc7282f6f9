Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The jobs of the fourth DAL group (legals, the marriage licence read by id, receipts) on an
''' in-memory store of their own, through the DALs as the processors call them (marriage licences
''' and print queues otherwise through their processors, ProcessorsGroup5Tests).
''' </summary>
Public Class DalGroup4Tests

    ''' <summary>
    ''' Every DAL and context in this class is built from this one string, so rows written through
    ''' one are read through the others. The store is shared by all the tests here, which is why
    ''' several checks filter to the ids a test created or use Contains rather than an exact list.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup4Tests"

    ''' <summary>
    ''' A Shared constructor runs once, before the first test instance is created. So the store
    ''' behind the connection string is set up, through a context on that same string, before any
    ''' DAL below touches it.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString))
    End Sub

    <Fact>
    Public Sub CitiesAndSubdivisions()
        Dim dal As New LegalsDal(ConnectionString)
        Dim city As New CityEditItem With {.Name = "ASPEN"}
        ' AddCity is expected to write the new key back into the edit item. The positive-id check
        ' and every later call that passes city.CityId rely on that.
        dal.AddCity(city)
        Assert.True(city.CityId > 0)
        Assert.Equal(city.CityId, dal.GetCityId("ASPEN"))
        ' An unknown name gives Nothing rather than 0, so callers test the nullable result for a
        ' missing city.
        Assert.Null(dal.GetCityId("NOWHERE"))
        ' The id argument excludes that record from the name check. With the city's own id,
        ' "ASPEN" is not taken, which is what an edit of that city needs. With 0, which matches no
        ' record, the same name counts as used, as it must when adding a new city.
        Assert.False(dal.IsCityNameUsed(city.CityId, "ASPEN"))
        Assert.True(dal.IsCityNameUsed(0, "ASPEN"))
        city.Name = "ASPEN PARK"
        ' The rename goes through UpdateCity on the same edit item. The grid read that follows
        ' must show the new name under the unchanged id.
        dal.UpdateCity(city)
        Assert.Contains(dal.GetCityGridItems(), Function(c) c.CityId = city.CityId AndAlso c.Name = "ASPEN PARK")

        Dim subdivision As New SubdivisionEditItem With {.Name = "HILLTOP", .Code = "HT", .CityId = city.CityId, .Township = "12"}
        dal.AddSubdivision(subdivision)
        Assert.True(subdivision.SubdivisionID > 0)
        Assert.Equal(subdivision.SubdivisionID, dal.GetSubdivisionId("HILLTOP"))
        ' Subdivision names are only unique within a city. The same name checked against
        ' city.CityId + 1000, a city never created, counts as unused.
        Assert.True(dal.IsSubdivisionNameUsed(0, "HILLTOP", city.CityId))
        Assert.False(dal.IsSubdivisionNameUsed(0, "HILLTOP", city.CityId + 1000))
        ' The code check is made with Nothing as its third argument. After the code changes from
        ' "HT" to "HT2", the old code is free again.
        Assert.True(dal.IsSubdivisionCodeUsed(0, "HT", Nothing))
        subdivision.Code = "HT2"
        dal.UpdateSubdivision(subdivision)
        Assert.False(dal.IsSubdivisionCodeUsed(0, "HT", Nothing))
        ' GetCityEntities(True) is expected to bring each city's Subdivisions with it. Single() on
        ' that collection shows exactly one subdivision is attached, and it carries the updated
        ' code.
        Dim withSubdivisions = dal.GetCityEntities(True).Single(Function(c) c.CityId = city.CityId)
        Assert.Equal("HT2", withSubdivisions.Subdivisions.Single().Code)
        ' The count uses >= because other tests may have added subdivisions to the shared store.
        Assert.True(dal.GetSubdivisionCount() >= 1)
    End Sub

    <Fact>
    Public Sub Legals()
        Dim dal As New LegalsDal(ConnectionString)
        ' The city exists only so that one legal can point at it, which the city-usage checks at
        ' the end depend on.
        Dim city As New CityEditItem With {.Name = "LEGALS CITY"}
        dal.AddCity(city)
        Dim document As DocumentEntity
        ' The document is written directly through a context. Its DocumentId is read after
        ' SaveChanges, once the store has assigned it, and every legal below is keyed on that id.
        Using ctx As New DocuProDataContext(ConnectionString)
            document = ctx.DocumentEntities.Add(New DocumentEntity With {.DocumentNumber = "L-1", .DocumentNumberPadded = "L-1", .ReturnToSelectionName = ""})
            ctx.SaveChanges()
        End Using
        Dim docId = document.DocumentId
        ' The three legals get sort orders 0, 2 and 1 through both the single and the bulk add.
        ' The order of insertion is therefore not the order of SortOrder.
        dal.AddLegalEntity(New LegalEntity With {.DocumentId = docId, .SortOrder = 0, .SurveyName = "ZETA SURVEY"})
        dal.AddLegalEntities(New List(Of LegalEntity) From {
            New LegalEntity With {.DocumentId = docId, .SortOrder = 2, .SurveyName = "ALPHA SURVEY", .CityId = city.CityId},
            New LegalEntity With {.DocumentId = docId, .SortOrder = 1, .SurveyName = "MID SURVEY", .Township = "7", .Range = "9", .Section = "3"}})

        ' MinSortOrder 1 drops the sort-0 legal. The expected {1, 2} shows the rest come back
        ' ascending by SortOrder even though 2 was inserted before 1.
        Dim legals = dal.GetLegalsByDocumentId(New LegalsCriteria With {.DocumentIdFilter = New List(Of Integer) From {docId}, .MinSortOrder = 1})
        Assert.Equal({1, 2}, legals.Select(Function(l) l.SortOrder.Value))
        ' The range read with the same id at both ends has no sort floor, so all three legals of
        ' the document are returned.
        Assert.Equal(3, dal.GetLegalsByDocumentIdRange(docId, docId).Count)

        Dim legal = legals.First()
        legal.Notes = "CHANGED"
        dal.UpdateLegal(legal)
        ' Even with 0 as the second bound, the changed legal must still be found, since Single
        ' throws if it is missing.
        Assert.Equal("CHANGED", dal.GetLegalsByDocumentIdRange(docId, 0).Single(Function(l) l.LegalId = legal.LegalId).Notes)

        Dim names = dal.GetSurveyNamesForDropDown()
        ' Comparing the list to its own sorted copy checks only the ascending order. The names it
        ' holds depend on what the shared store contains.
        Assert.Equal(names.OrderBy(Function(n) n).ToList(), names)

        ' The ALPHA legal is the only one carrying the city's id, so the city counts as used and
        ' its document list is exactly this document.
        Assert.True(dal.IsCityUsedOnDocuments(city.CityId))
        Assert.Equal({docId}, dal.GetDocumentIdsUsingCity(city.CityId))
        ' The township, range and section are matched together. Only the MID legal carries "7",
        ' "9" and "3".
        Assert.True(dal.IsTRSRecordUsedOnAnyLegals("7", "9", "3"))
        Assert.Contains(dal.GetValidUniqueTRSRecords(), Function(t) t.LegalTownship = "7" AndAlso t.LegalRange = "9" AndAlso t.LegalSection = "3")
    End Sub

    <Fact>
    Public Sub TownshipRangeSection()
        Dim dal As New LegalsDal(ConnectionString)
        ' Township "05" and the second record's "5" differ only by a leading zero. Every grid read
        ' below filters on "05" and finds only this record, so the filter is expected to compare
        ' the text as stored, not as a number.
        Dim trs As New TownshipRangeSectionEntity With {.Township = "05", .Range = "21", .Section = "4", .SectionTemplateID = 2}
        dal.AddTRSEntity(trs)
        dal.AddTRSEntity(New TownshipRangeSectionEntity With {.Township = "5", .Range = "22", .Section = "5"})
        Using ctx As New DocuProDataContext(ConnectionString)
            ' One government lot is attached by TownshipRangeSectionID, which the grid item must
            ' report as GovernmentLotCount 1.
            ctx.GovernmentLotEntities.Add(New GovernmentLotEntity With {.Lot = "1", .TownshipRangeSectionID = trs.TownshipRangeSectionID})
            ctx.SaveChanges()
        End Using

        Dim item = dal.GetTRSGridItems(New TRSCriteria With {.TownshipFilter = "05", .RangeFilter = "21"}).Single()
        Assert.Equal(1, item.GovernmentLotCount)
        ' The integer SectionTemplateID 2 is expected to reach the grid item as the text "2".
        Assert.Equal("2", item.SectionTemplateId)


        trs.Section = "6"
        ' UpdateTRSEntity saves the changed Section on the same entity, so the filtered grid read
        ' returns "6".
        dal.UpdateTRSEntity(trs)
        Assert.Equal("6", dal.GetTRSGridItems(New TRSCriteria With {.TownshipFilter = "05"}).Single().Section)
        dal.DeleteTRS(trs.TownshipRangeSectionID)
        ' After DeleteTRS the "05" filter finds nothing. The "5" record still exists but does not
        ' match.
        Assert.Empty(dal.GetTRSGridItems(New TRSCriteria With {.TownshipFilter = "05"}))
    End Sub

    <Fact>
    Public Sub MarriageLicenceIsReadById()
        ' TestStore.Add returns the added rows, and (0) takes the licence with its store-assigned
        ' LicenseID, which the read by id then uses.
        Dim license = TestStore.Add(ConnectionString, New MarriageLicenseEntity With {.LicenseNumber = "ML-1", .MasterControlNumber = "MC-1", .IssuedByTitle = "Clerk", .MarriageNotes = ""})(0)
        Assert.Equal("ML-1", New MarriageLicenseDal(ConnectionString).GetLicenseEntity(license.LicenseID).LicenseNumber)
    End Sub

    <Fact>
    Public Sub CashDrawers()
        Dim dal As New ReceiptDal(ConnectionString)
        Dim drawer As New CashDrawer With {.Name = "FRONT", .Workstation = "WS-CD", .IsActive = True}
        dal.AddCashDrawer(drawer)
        ' The second drawer is inactive and on another workstation, so each criteria flag below
        ' has something to include or exclude.
        dal.AddCashDrawer(New CashDrawer With {.Name = "BACK", .Workstation = "WS-OTHER", .IsActive = False})
        Assert.True(drawer.CashDrawerId > 0)
        ' The arguments are name first, then the id to exclude. With 0 nothing is excluded and
        ' "FRONT" is taken. With the drawer's own id it is free.
        Assert.True(dal.IsCashDrawerNameUsed("FRONT", 0))
        Assert.False(dal.IsCashDrawerNameUsed("FRONT", drawer.CashDrawerId))

        ' Default criteria leave out inactive drawers, so "BACK" is missing from this list.
        Assert.Equal({"FRONT"}, dal.GetCashDrawers(New CashDrawerCriteria).Select(Function(d) d.Name))
        ' IncludeInactive brings "BACK" in. The expected order "BACK", "FRONT" shows the drawers
        ' are sorted by name, not by id.
        Assert.Equal({"BACK", "FRONT"}, dal.GetCashDrawers(New CashDrawerCriteria With {.IncludeInactive = True}).Select(Function(d) d.Name))
        ' WorkstationFilter narrows the list to the drawer on "WS-CD", even with inactive drawers
        ' included.
        Assert.Equal({"FRONT"}, dal.GetCashDrawers(New CashDrawerCriteria With {.IncludeInactive = True, .WorkstationFilter = "WS-CD"}).Select(Function(d) d.Name))
        ' Selection items carry the drawer id as Value. After the rename below, DisplayText
        ' carries the name.
        Assert.Equal({drawer.CashDrawerId}, dal.GetCashDrawersForSelection(New CashDrawerCriteria With {.IncludeInactive = True, .WorkstationFilter = "WS-CD"}).Select(Function(d) d.Value))

        drawer.Name = "FRONT 2"
        dal.UpdateCashDrawer(drawer)
        Assert.Equal("FRONT 2", dal.GetCashDrawersForSelection(New CashDrawerCriteria).Single().DisplayText)

        Assert.False(dal.DoesCashDrawerHaveReceiptsAssociated(drawer.CashDrawerId))
        Assert.False(dal.DoesCashDrawerHaveUsersAssociated(drawer.CashDrawerId))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' A receipt and a user both referencing the drawer are added through a context, which
            ' turns each association check from False to True.
            ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "CD-1", .CashDrawerId = drawer.CashDrawerId})
            ctx.UserEntities.Add(New UserEntity With {.UserName = "cashier", .CashDrawerId = drawer.CashDrawerId})
            ctx.SaveChanges()
        End Using
        Assert.True(dal.DoesCashDrawerHaveReceiptsAssociated(drawer.CashDrawerId))
        Assert.True(dal.DoesCashDrawerHaveUsersAssociated(drawer.CashDrawerId))

        ' DeleteCashDrawer is expected to remove the drawer even with a receipt and a user
        ' pointing at it. The empty default list does not show "BACK", which is inactive.
        dal.DeleteCashDrawer(drawer.CashDrawerId)
        Assert.Empty(dal.GetCashDrawers(New CashDrawerCriteria))
    End Sub

    <Fact>
    Public Sub FeeInputsStructuresAndItems()
        Dim dal As New ReceiptDal(ConnectionString)
        ' The POCO add writes its key back into FeeInputId, while AddFeeInputEntity returns the
        ' key. The later input is expected to get the higher id.
        Dim input As New FeeInput With {.Code = "[pages]", .Name = "Pages", .Type = "N"}
        dal.AddFeeInput(input)
        Dim otherInputId = dal.AddFeeInputEntity(New FeeInputEntity With {.Code = "[copies]", .Name = "Copies"})
        Assert.True(input.FeeInputId > 0 AndAlso otherInputId > input.FeeInputId)
        Assert.True(dal.IsFeeInputCodeUsed("[pages]", 0))
        ' As with the other name checks, passing the input's own id excludes it, so "Pages" is not
        ' taken by another record.
        Assert.False(dal.IsFeeInputNameUsed("Pages", input.FeeInputId))
        input.Name = "Page count"
        dal.UpdateFeeInput(input)
        Assert.True(dal.IsFeeInputNameUsed("Page count", 0))
        ' Only codes with no matching fee input are returned. "[pages]" exists and drops out, and
        ' "[missing]" is kept.
        Assert.Equal({"[missing]"}, dal.GetUnmatchedFeeInputs(New List(Of String) From {"[pages]", "[missing]"}))

        Dim structure1 As New FeeStructure With {.Name = "DEED FEES", .IsActive = True, .RequirePagesInput = True}
        dal.AddFeeStructure(structure1)
        ' The inactive structure comes through the entity path, which returns its key. Its
        ' RequirePagesInput False makes the second pages check False.
        Dim inactiveId = dal.AddFeeStructureEntity(New FeeStructureEntity With {.Name = "OLD FEES", .Active = False, .RequirePagesInput = False})
        Assert.True(dal.DoesFeeStructureRequirePagesInput(structure1.FeeStructureId))
        Assert.False(dal.DoesFeeStructureRequirePagesInput(inactiveId))
        ' The drop-down is limited to the two structures made here because of the shared store.
        ' Only the active "DEED FEES" is listed.
        Assert.Equal({"DEED FEES"}, dal.GetFeeStructuresForDropDown().Where(Function(i) i.Value = structure1.FeeStructureId OrElse i.Value = inactiveId).Select(Function(i) i.DisplayText))
        ' Matching returns the names that exist, inactive ones included, sorted by name. "DEED
        ' FEES" comes before "OLD FEES" though asked in the other order, and "NONE" drops out.
        Assert.Equal({"DEED FEES", "OLD FEES"}, dal.GetMatchingFeeStructures(New List(Of String) From {"OLD FEES", "DEED FEES", "NONE"}))
        ' Excluding the inactive structure's id still finds "DEED FEES" on structure1. Once
        ' structure1 is renamed, the old name is free.
        Assert.True(dal.IsFeeStructureNameUsed("DEED FEES", inactiveId))
        structure1.Name = "DEED FEES 2"
        dal.UpdateFeeStructure(structure1)
        Assert.False(dal.IsFeeStructureNameUsed("DEED FEES", inactiveId))
        Assert.False(dal.IsFeeStructureAssociatedWithDepartmentInstruments(structure1.FeeStructureId))

        ' The formula names "[base fee]", which was never added as a fee input. It still appears
        ' among the codes below, so the codes are read from the formula text.
        Dim item As New FeeItem With {.FeeStructureId = structure1.FeeStructureId, .Name = "Recording", .Formula = "[pages] * 5 + [base fee]", .IsActive = True}
        dal.AddFeeItem(item)
        ' The second item is inactive. Its "[copies]" and "[Bad_Code]" do not appear in the
        ' expected code list, only the active item's "[pages]" and "[base fee]", in the order they
        ' occur in its formula.
        dal.AddFeeItem(New FeeItem With {.FeeStructureId = structure1.FeeStructureId, .Name = "Archive", .Formula = "[copies] + [Bad_Code]", .IsActive = False})
        Assert.Equal({"[pages]", "[base fee]"}, dal.GetFeeInputCodesForFeeStructures(New List(Of Integer) From {structure1.FeeStructureId}))
        Assert.True(dal.IsFeeInputUsedInAnyFeeStructures("[pages]"))
        Assert.True(dal.IsFeeItemNameUsedWithinFeeStructure("Recording", structure1.FeeStructureId, 0))
        ' Item names are unique only within one fee structure. The same name checked against the
        ' inactive structure counts as free.
        Assert.False(dal.IsFeeItemNameUsedWithinFeeStructure("Recording", inactiveId, 0))
        Assert.False(dal.IsFeeItemUsedInAnyTransactions(item.FeeItemId))
        item.Formula = "[pages] * 6"
        dal.UpdateFeeItem(item)
        ' The item list includes the inactive "Archive" and is sorted by name.
        Assert.Equal({"Archive", "Recording"}, dal.GetFeeItemEntitiesForFeeStructure(structure1.FeeStructureId).Select(Function(f) f.Name))

        ' Only inactive items are deleted.
        dal.DeleteFeeItem(item.FeeItemId)
        ' The first delete leaves both items because "Recording" is still active. Deactivating it
        ' first is what lets the second delete remove it.
        Assert.Equal(2, dal.GetFeeItemEntitiesForFeeStructure(structure1.FeeStructureId).Count)
        dal.UpdateFeeItemActiveStatus(item.FeeItemId, False)
        dal.DeleteFeeItem(item.FeeItemId)
        Assert.Equal({"Archive"}, dal.GetFeeItemEntitiesForFeeStructure(structure1.FeeStructureId).Select(Function(f) f.Name))
        ' DeleteFeeItemsForFeeStructure removes the remaining item without the active-status step
        ' needed before.
        dal.DeleteFeeItemsForFeeStructure(structure1.FeeStructureId)
        Assert.Empty(dal.GetFeeItemEntitiesForFeeStructure(structure1.FeeStructureId))

        dal.DeleteFeeStructure(inactiveId)
        dal.DeleteFeeInput(otherInputId)
        ' With "OLD FEES" deleted, only the renamed structure matches. Deleting the "[copies]"
        ' input frees its code.
        Assert.Equal({"DEED FEES 2"}, dal.GetMatchingFeeStructures(New List(Of String) From {"OLD FEES", "DEED FEES 2"}))
        Assert.False(dal.IsFeeInputCodeUsed("[copies]", 0))
    End Sub

    <Fact>
    Public Sub PaymentTypes()
        Dim dal As New ReceiptDal(ConnectionString)
        ' Cash is the only type flagged NonChargeDefault, Refund Check the only one flagged
        ' DefaultRefund and Account the only on-account type. The flag checks below rely on that.
        Dim cash As New DocuProCommon.POCO.PaymentType With {.Name = "Cash", .NonChargeDefault = True}
        dal.AddPaymentType(cash)
        Dim refund As New DocuProCommon.POCO.PaymentType With {.Name = "Refund Check", .IsRefundType = True, .DefaultRefund = True, .ReferenceRequired = True}
        dal.AddPaymentType(refund)
        Dim account As New DocuProCommon.POCO.PaymentType With {.Name = "Account", .OnAccount = True}
        dal.AddPaymentType(account)

        ' GetCashPaymentTypeID is expected to resolve to the Cash type created here.
        Assert.Equal(cash.PaymentTypeID, dal.GetCashPaymentTypeID())
        Assert.Equal(refund.PaymentTypeID, dal.GetPaymentTypeIdByName("Refund Check"))
        Assert.Equal("Account", dal.GetPaymentTypeDescription(account.PaymentTypeID))
        Dim mine = {cash.PaymentTypeID, refund.PaymentTypeID, account.PaymentTypeID}
        ' Default criteria omit on-account types, so Account is missing. The result is narrowed to
        ' this test's ids and sorted by name.
        Assert.Equal({"Cash", "Refund Check"}, dal.GetPaymentTypes(New PaymentTypeCriteria).Where(Function(p) mine.Contains(p.PaymentTypeID)).Select(Function(p) p.Name))
        ' IncludeOnAccountTypes adds Account, and the name order puts it first.
        Assert.Equal({"Account", "Cash", "Refund Check"}, dal.GetPaymentTypesForSelection(New PaymentTypeCriteria With {.IncludeOnAccountTypes = True}).Where(Function(p) mine.Contains(p.Value)).Select(Function(p) p.DisplayText))
        ' OnlyIncludeFlaggedAsRefund keeps only the refund type. The Single read afterwards shows
        ' it is the one refund type in this store.
        Assert.Equal({refund.PaymentTypeID}, dal.GetPaymentTypesForSelection(New PaymentTypeCriteria With {.OnlyIncludeFlaggedAsRefund = True}).Select(Function(p) p.Value))
        Assert.True(dal.GetPaymentTypes(New PaymentTypeCriteria With {.OnlyIncludeFlaggedAsRefund = True}).Single().DefaultRefund)

        ' These checks look at types other than the id passed. With Cash's id, Refund Check's
        ' DefaultRefund is found, giving True. With Refund Check's own id, no other type has it,
        ' giving False. With Cash's id, NonChargeDefault is found on no other type, giving False.
        Assert.True(dal.DoPaymentTypesHaveDefaultRefundTypeSet(cash.PaymentTypeID))
        Assert.False(dal.DoPaymentTypesHaveDefaultRefundTypeSet(refund.PaymentTypeID))
        Assert.False(dal.DoPaymentTypesHaveNonChargeDefaultSet(cash.PaymentTypeID))
        Assert.True(dal.IsReferenceRequiredForPaymentType(refund.PaymentTypeID))
        refund.ReferenceRequired = False
        ' Clearing ReferenceRequired through UpdatePaymentType turns the reference check from True
        ' to False.
        dal.UpdatePaymentType(refund)
        Assert.False(dal.IsReferenceRequiredForPaymentType(refund.PaymentTypeID))

        dal.DeletePaymentType(account.PaymentTypeID)
        ' Once the type is deleted, its description reads as Nothing.
        Assert.Null(dal.GetPaymentTypeDescription(account.PaymentTypeID))
    End Sub

    <Fact>
    Public Sub Adjustments()
        Dim dal As New ReceiptDal(ConnectionString)
        Dim options As New OptionsDal(ConnectionString)
        ' The county_name and office_city options become the adjustment receipt's CustomerName and
        ' CustomerCity when it is read back below.
        options.AddOption(New OptionCriteria With {.OptionKey = "county_name", .OptionValue = "EXAMPLE COUNTY"})
        options.AddOption(New OptionCriteria With {.OptionKey = "office_city", .OptionValue = "SPRINGFIELD"})
        Dim paymentType As New DocuProCommon.POCO.PaymentType With {.Name = "Adj Credit"}
        dal.AddPaymentType(paymentType)

        Dim adjustmentType As New ReceiptAdjustmentType With {.Name = "Overpayment", .AffectsCash = True, .IsNegative = False, .PaymentTypeID = paymentType.PaymentTypeID}
        dal.AddReceiptAdjustmentType(adjustmentType)
        Assert.Equal(adjustmentType.ReceiptAdjustmentTypeID, dal.GetAdjustmentTypeIdByName("Overpayment"))
        ' No revenue account counts as set up until RevenueAccountID is given. After the update,
        ' the entity read returns that 12.
        Assert.False(dal.IsRevenueAccountSetupForAdjustmentType(adjustmentType.ReceiptAdjustmentTypeID))
        adjustmentType.RevenueAccountID = 12
        dal.UpdateReceiptAdjustmentType(adjustmentType)
        Assert.True(dal.IsRevenueAccountSetupForAdjustmentType(adjustmentType.ReceiptAdjustmentTypeID))
        Assert.Equal(12, dal.GetAdjustmentTypeEntity(adjustmentType.ReceiptAdjustmentTypeID).RevenueAccountID)

        ' The adjustment receipt, then its transaction (AddReceiptAdjustment stores only the receipt).
        Dim adjustment As New AdjustmentReceipt With {.ReceiptNumber = "ADJ-1", .ReceiptDate = #2026-01-05#, .ReceiptMemo = "memo", .CashDrawerId = 3, .UserId = 4}
        dal.AddReceiptAdjustment(adjustment)
        ' Until its transaction exists, GetAdjustmentReceipt gives Nothing for the stored receipt.
        ' GetReceiptById already finds it, typed "Adjustment".
        Assert.Null(dal.GetAdjustmentReceipt(adjustment.ReceiptId))
        Dim receipt = dal.GetReceiptById(adjustment.ReceiptId)
        Assert.Equal("EXAMPLE COUNTY", receipt.CustomerName)
        Assert.Equal("SPRINGFIELD", receipt.CustomerCity)
        Assert.Equal("Adjustment", receipt.Type)
        ' The transaction names its adjustment type and payment type as text. The adjustment read
        ' back maps "Overpayment" and "Adj Credit" to their ids and PaymentReference to
        ' ReferenceNumber.
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = adjustment.ReceiptId, .TransactionType = "Overpayment", .PaymentType = "Adj Credit", .Amount = 15D, .PaymentReference = "R-9", .AccountId = 12})

        Dim read = dal.GetAdjustmentReceipt(adjustment.ReceiptId)
        Assert.Equal(adjustmentType.ReceiptAdjustmentTypeID, read.AdjustmentTypeId)
        Assert.Equal(paymentType.PaymentTypeID, read.PaymentTypeId)
        Assert.Equal(15D, read.Amount)
        Assert.Equal("R-9", read.ReferenceNumber)
        Assert.False(read.IsVoided)
        read.ReceiptMemo = "changed"
        ' UpdateReceiptAdjustment writes the adjustment's ReceiptMemo into the receipt's Memo,
        ' which is where the read back looks.
        dal.UpdateReceiptAdjustment(read)
        Assert.Equal("changed", dal.GetReceiptById(adjustment.ReceiptId).Memo)

        dal.DeleteReceiptAdjustmentType(adjustmentType.ReceiptAdjustmentTypeID)
        ' After DeleteReceiptAdjustmentType the type entity reads as Nothing.
        Assert.Null(dal.GetAdjustmentTypeEntity(adjustmentType.ReceiptAdjustmentTypeID))
    End Sub

    <Fact>
    Public Sub AdjustmentsOnlyRevenueAccountSummary()
        Dim dal As New ReceiptDal(ConnectionString)
        Dim onlyAdjusted, netted, mixed As AccountEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            onlyAdjusted = ctx.AccountEntities.Add(New AccountEntity With {.Name = "Adjusted", .AccountNumber = "100-SUM"})
            netted = ctx.AccountEntities.Add(New AccountEntity With {.Name = "Netted", .AccountNumber = "150-SUM"})
            mixed = ctx.AccountEntities.Add(New AccountEntity With {.Name = "Mixed", .AccountNumber = "200-SUM"})
            ctx.SaveChanges()
            ' Both receipts belong to user 77, which the summary's UserIdFilter selects. One is an
            ' adjustment receipt and the other a sale.
            Dim adjustment = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "SUM-1", .Type = "Adjustment", .UserId = 77})
            Dim sale = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "SUM-2", .Type = "Currency", .UserId = 77})
            ctx.SaveChanges()
            ' The two rows on the adjusted account give 10 + (-3) = 7, the amount the single
            ' summary line must carry.
            ctx.TransactionEntities.Add(New TransactionEntity With {.ReceiptId = adjustment.ReceiptId, .AccountId = onlyAdjusted.AccountId, .Amount = 10D})
            ctx.TransactionEntities.Add(New TransactionEntity With {.ReceiptId = adjustment.ReceiptId, .AccountId = onlyAdjusted.AccountId, .Amount = -3D})
            ' Adjustments that net to zero leave the account out, though another account follows it.
            ctx.TransactionEntities.Add(New TransactionEntity With {.ReceiptId = adjustment.ReceiptId, .AccountId = netted.AccountId, .Amount = 4D})
            ctx.TransactionEntities.Add(New TransactionEntity With {.ReceiptId = adjustment.ReceiptId, .AccountId = netted.AccountId, .Amount = -4D})
            ' The mixed account has an adjustment row but also a row on the sale receipt, so it is
            ' expected to be left out of the summary.
            ctx.TransactionEntities.Add(New TransactionEntity With {.ReceiptId = adjustment.ReceiptId, .AccountId = mixed.AccountId, .Amount = 5D})
            ctx.TransactionEntities.Add(New TransactionEntity With {.ReceiptId = sale.ReceiptId, .AccountId = mixed.AccountId, .Amount = 8D})
            ctx.SaveChanges()
        End Using

        Dim summary = dal.GetAccountsWithAdjustmentsOnlySummary(New TransactionCriteria With {.UserIdFilter = 77})
        ' Single shows that only the adjusted account remains. Netted sums to zero and mixed has
        ' non-adjustment activity.
        Dim line = summary.Single()
        Assert.Equal(onlyAdjusted.AccountId, line.AccountId)
        Assert.Equal(7D, line.Amount)
    End Sub

    <Fact>
    Public Sub ReceiptsVoidsAndDeletes()
        Dim dal As New ReceiptDal(ConnectionString)
        Dim receipt, other As ReceiptEntity
        Dim department As DepartmentEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The department's next number starts at 110. Deleting the receipt with
            ' reverseAutoNumber is expected to set it back to 109.
            department = ctx.DepartmentEntities.Add(New DepartmentEntity With {.DepartmentName = "RECORDING", .UseAutoNumber = True, .NextAvailableNumber = 110})
            receipt = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "V-1", .Type = "Currency", .Memo = "first"})
            other = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "V-2", .Type = "Adjustment"})
            ctx.SaveChanges()
            ' The document ties the receipt to the department, and the receipt item and
            ' transaction below are children that the delete is expected to remove with it.
            ctx.DocumentEntities.Add(New DocumentEntity With {.DocumentNumber = "V-DOC", .ReturnToSelectionName = "", .ReceiptId = receipt.ReceiptId, .DepartmentId = department.DepartmentId})
            ctx.ReceiptItemEntities.Add(New ReceiptItemEntity With {.ReceiptId = receipt.ReceiptId})
            ctx.SaveChanges()
        End Using
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .PaymentType = "Cash", .Amount = 20D})

        Assert.Equal(receipt.ReceiptId, dal.GetIdByNumber("V-1"))
        Assert.Equal(other.ReceiptId, dal.GetReceiptIDFromNumber("V-2"))
        ' An unknown number gives 0 here, not Nothing.
        Assert.Equal(0, dal.GetReceiptIDFromNumber("NONE"))
        Assert.Equal("Currency", dal.GetVoidReceipt(receipt.ReceiptId).Type)
        ' Nothing entries are dropped before the sort comparison, since receipts created elsewhere
        ' in the shared store may have no Type.
        Dim types = dal.GetReceiptTypes().Where(Function(t) t IsNot Nothing).ToList()
        Assert.Equal(types.OrderBy(Function(t) t).ToList(), types)

        Dim transaction = dal.GetReceiptTransactionsInfo(receipt.ReceiptId).Single()
        Assert.Equal("Cash", transaction.PaymnetType)
        ' Once voided, the transaction no longer appears in the transaction info list.
        dal.VoidTransaction(transaction.TransactionId)
        Assert.Empty(dal.GetReceiptTransactionsInfo(receipt.ReceiptId))
        ' VoidReceipt sets Void and appends the reason to the existing memo after a line break:
        ' "first", a new line, then "entered twice".
        dal.VoidReceipt(receipt.ReceiptId, "entered twice")
        Dim voided = dal.GetReceiptById(receipt.ReceiptId)
        Assert.True(voided.Void)
        Assert.Equal("first" & Environment.NewLine & "entered twice", voided.Memo)
        voided.Memo = "rewritten"
        ' UpdateReceipt replaces the whole memo, including the appended void reason.
        dal.UpdateReceipt(voided)
        Assert.Equal("rewritten", dal.GetReceiptById(receipt.ReceiptId).Memo)

        ' Deleting with reverseAutoNumber gives the department's number back.
        dal.DeleteReceipt(receipt.ReceiptId, True)
        Assert.Null(dal.GetReceiptById(receipt.ReceiptId))
        Using ctx As New DocuProDataContext(ConnectionString)
            ' The department number has gone from 110 to 109. The receipt's items and transactions
            ' are gone with it.
            Assert.Equal(109, ctx.DepartmentEntities.Find(department.DepartmentId).NextAvailableNumber)
            Assert.Empty(ctx.ReceiptItemEntities.Where(Function(i) i.ReceiptId = receipt.ReceiptId))
            Assert.Empty(ctx.TransactionEntities.Where(Function(t) t.ReceiptId = receipt.ReceiptId))
        End Using
        ' RemoveReceipt removes a receipt with no document or department attached.
        dal.RemoveReceipt(other.ReceiptId)
        Assert.Null(dal.GetVoidReceipt(other.ReceiptId))
    End Sub

    <Fact>
    Public Sub TransactionsAndPaymentOnAccount()
        Dim dal As New ReceiptDal(ConnectionString)
        Dim receipt, poa, user As ReceiptEntity
        Dim item As ReceiptItemEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            ' Three receipts are used: one for totals, one as the payment on account, and one
            ' whose item draws on it.
            receipt = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "T-1"})
            poa = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "T-POA"})
            user = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "T-3"})
            ctx.SaveChanges()
            item = ctx.ReceiptItemEntities.Add(New ReceiptItemEntity With {.ReceiptId = user.ReceiptId})
            ctx.SaveChanges()
        End Using

        ' A receipt with no rows has no change and nothing paid.
        Assert.Equal(0D, dal.GetChangeAmount(receipt.ReceiptId))
        Assert.Equal(0D, dal.GetPaidAmount(receipt.ReceiptId))
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .Amount = 50D})
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Change", .Amount = -7.5D})
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .TransactionType = "Payment", .Amount = 30D, .Void = True})
        ' Only the Change row counts toward change, giving -7.5. Paid counts only the unvoided
        ' Payment row: 50, not 50 + 30.
        Assert.Equal(-7.5D, dal.GetChangeAmount(receipt.ReceiptId))
        Assert.Equal(50D, dal.GetPaidAmount(receipt.ReceiptId))

        ' A payment on account counts as used once another receipt's item draws on it.
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = poa.ReceiptId, .POAReceiptId = poa.ReceiptId, .Amount = 100D})
        ' The POA receipt's own transaction, pointing at itself, does not count as a use.
        Assert.False(dal.DoesPoaHaveReceipt(poa.ReceiptId))
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = user.ReceiptId, .ReceiptItemId = item.ReceiptItemId, .POAReceiptId = poa.ReceiptId, .FeeItemId = 5, .Amount = -20D})
        ' The voided row for fee item 6 on the same receipt item is left out, so the fee item list
        ' holds only 5.
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = user.ReceiptId, .ReceiptItemId = item.ReceiptItemId, .FeeItemId = 6, .Amount = -1D, .Void = True})
        Assert.True(dal.DoesPoaHaveReceipt(poa.ReceiptId))
        Assert.Equal({5}, dal.GetFeeItemIDsUsedForReceiptItem(item.ReceiptItemId))
        ' Deleting the POA transactions clears the POA receipt's own rows. The drawing row sits on
        ' the other receipt, so the POA still counts as used.
        dal.DeleteExistingPoaTransactions(poa.ReceiptId)
        Assert.Empty(dal.GetReceiptTransactionsInfo(poa.ReceiptId))
        Assert.True(dal.DoesPoaHaveReceipt(poa.ReceiptId))
    End Sub

    <Fact>
    Public Sub ReceiptPrintData()
        Dim dal As New ReceiptDal(ConnectionString)
        Dim receipt As ReceiptEntity
        Dim item As ReceiptItemEntity
        Dim separate, plain As FeeItemEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            ' Only definitions of the Receipt report type are expected in the custom-receipt list.
            ' The certificate definition is left out.
            ctx.ReportDefinitionEntities.Add(New ReportDefinitionEntity With {.Name = "Receipt layout", .ReportType = ReportTypes.Receipt})
            ctx.ReportDefinitionEntities.Add(New ReportDefinitionEntity With {.Name = "Certificate", .ReportType = ReportTypes.titlecertificate})
            receipt = ctx.ReceiptEntities.Add(New ReceiptEntity With {.ReceiptNumber = "P-1"})
            separate = ctx.FeeItemEntities.Add(New FeeItemEntity With {.Name = "Surcharge", .Active = True, .SeparateLineItem = True})
            plain = ctx.FeeItemEntities.Add(New FeeItemEntity With {.Name = "Recording", .Active = True})
            ctx.SaveChanges()
            ' GetReceiptItemFees is called with the document id 4242 and returns this item's
            ' ChargeTotal of 31.
            item = ctx.ReceiptItemEntities.Add(New ReceiptItemEntity With {.ReceiptId = receipt.ReceiptId, .DocumentId = 4242, .ChargeTotal = 31D})
            ctx.SaveChanges()
        End Using
        ' Fee amounts are stored as negatives: -6 on the separate-line fee, then -25 and 0 on the
        ' plain fee.
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .ReceiptItemId = item.ReceiptItemId, .FeeItemId = separate.FeeItemId, .Amount = -6D})
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .ReceiptItemId = item.ReceiptItemId, .FeeItemId = plain.FeeItemId, .Amount = -25D})
        dal.AddTransaction(New TransactionEntity With {.ReceiptId = receipt.ReceiptId, .ReceiptItemId = item.ReceiptItemId, .FeeItemId = plain.FeeItemId, .Amount = 0D})

        Assert.Equal({"Receipt layout"}, dal.GetActiveReportsCustomReceipts().Select(Function(r) r.ReportName))
        Assert.Equal(31D, dal.GetReceiptItemFees(4242))
        ' Only the fee item flagged SeparateLineItem becomes a receipt line, with its -6 reported
        ' as 6.
        Dim lineItem = dal.GetFeeItemsToBeViewedAsReceiptLineItems(receipt.ReceiptId).Single()
        Assert.Equal("Surcharge", lineItem.ItemName)
        Assert.Equal(6D, lineItem.Fees)
        ' Three transactions yield two breakdown entries with positive amounts. The zero-amount
        ' row adds no entry of its own, and Recording totals 25.
        Dim breakdown = dal.GetReceiptReportFeeItems(receipt.ReceiptId).OrderBy(Function(b) b.Amount).ToList()
        Assert.Equal({"Surcharge", "Recording"}, breakdown.Select(Function(b) b.FeeItemName))
        Assert.Equal({6D, 25D}, breakdown.Select(Function(b) b.Amount))
    End Sub

    <Fact>
    Public Sub ReceiptLookUps()
        Dim dal As New ReceiptDal(ConnectionString)
        Using ctx As New DocuProDataContext(ConnectionString)
            ctx.CustomFieldGroupEntities.Add(New CustomFieldGroupEntity With {.GroupName = "Zoning"})
            ctx.CustomFieldEntities.Add(New CustomFieldEntity With {.FieldName = "Parcel Use"})
            Dim walkIn = ctx.SourceEntities.Add(New SourceEntity With {.SourceName = "Walk-in"})
            Dim mail = ctx.SourceEntities.Add(New SourceEntity With {.SourceName = "Mail"})
            Dim pickup = ctx.ReturnMethodEntities.Add(New ReturnMethodEntity With {.ReturnMethodName = "Pickup"})
            Dim post = ctx.ReturnMethodEntities.Add(New ReturnMethodEntity With {.ReturnMethodName = "Email"})
            Dim courier = ctx.ReturnMethodEntities.Add(New ReturnMethodEntity With {.ReturnMethodName = "Courier"})
            ctx.SaveChanges()
            ' Pickup is linked to both sources and Email only to Mail. Each source's list
            ' therefore differs, and the full list must show Pickup once.
            ctx.SourceReturnMethodsEntities.Add(New SourceReturnMethodsEntity With {.SourceID = walkIn.SourceID, .ReturnMethodID = pickup.ReturnMethodID})
            ctx.SourceReturnMethodsEntities.Add(New SourceReturnMethodsEntity With {.SourceID = mail.SourceID, .ReturnMethodID = post.ReturnMethodID})
            ctx.SourceReturnMethodsEntities.Add(New SourceReturnMethodsEntity With {.SourceID = mail.SourceID, .ReturnMethodID = pickup.ReturnMethodID})
            ctx.SourceReturnMethodsEntities.Add(New SourceReturnMethodsEntity With {.SourceID = walkIn.SourceID, .ReturnMethodID = courier.ReturnMethodID})
            ctx.SaveChanges()
            ' Mail's methods come back sorted by name.
            Assert.Equal({"Email", "Pickup"}, dal.GetReturnMethods(mail.SourceID).Select(Function(m) m.ReturnMethodName))
        End Using

        Assert.Contains(dal.GetCustomFieldGroupsForSelection(), Function(g) g.DisplayText = "Zoning")
        Assert.Contains(dal.GetCustomFieldsForSelection(), Function(f) f.DisplayText = "Parcel Use")
        ' Source id 0 returns every return method once, sorted by name, even though Pickup is
        ' linked twice.
        Assert.Equal({"Courier", "Email", "Pickup"}, dal.GetReturnMethods(0).Select(Function(m) m.ReturnMethodName))
        ' Exactly two sources are expected, the two created here.
        Assert.Equal(2, dal.GetSources().Count)
    End Sub

End Class
