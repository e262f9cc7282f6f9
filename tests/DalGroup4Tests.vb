Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The jobs of the fourth DAL group (legals, marriage licences, print queues, receipts) on an
''' in-memory store of their own, through the DALs as the processors call them.
''' </summary>
Public Class DalGroup4Tests

    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup4Tests"

    Shared Sub New()
        Using ctx As New DocuProDataContext(ConnectionString)
            ctx.Database.CreateIfNotExists()
        End Using
    End Sub

    <Fact>
    Public Sub CitiesAndSubdivisions()
        Dim dal As New LegalsDal(ConnectionString)
        Dim city As New CityEditItem With {.Name = "ASPEN"}
        dal.AddCity(city)
        Assert.True(city.CityId > 0)
        Assert.Equal(city.CityId, dal.GetCityId("ASPEN"))
        Assert.Null(dal.GetCityId("NOWHERE"))
        Assert.False(dal.IsCityNameUsed(city.CityId, "ASPEN"))
        Assert.True(dal.IsCityNameUsed(0, "ASPEN"))
        city.Name = "ASPEN PARK"
        dal.UpdateCity(city)
        Assert.Contains(dal.GetCityGridItems(), Function(c) c.CityId = city.CityId AndAlso c.Name = "ASPEN PARK")

        Dim subdivision As New SubdivisionEditItem With {.Name = "HILLTOP", .Code = "HT", .CityId = city.CityId, .Township = "12"}
        dal.AddSubdivision(subdivision)
        Assert.True(subdivision.SubdivisionID > 0)
        Assert.Equal(subdivision.SubdivisionID, dal.GetSubdivisionId("HILLTOP"))
        Assert.True(dal.IsSubdivisionNameUsed(0, "HILLTOP", city.CityId))
        Assert.False(dal.IsSubdivisionNameUsed(0, "HILLTOP", city.CityId + 1000))
        Assert.True(dal.IsSubdivisionCodeUsed(0, "HT", Nothing))
        subdivision.Code = "HT2"
        dal.UpdateSubdivision(subdivision)
        Assert.False(dal.IsSubdivisionCodeUsed(0, "HT", Nothing))
        Dim withSubdivisions = dal.GetCityEntities(True).Single(Function(c) c.CityId = city.CityId)
        Assert.Equal("HT2", withSubdivisions.Subdivisions.Single().Code)
        Assert.True(dal.GetSubdivisionCount() >= 1)
    End Sub

    <Fact>
    Public Sub Legals()
        Dim dal As New LegalsDal(ConnectionString)
        Dim city As New CityEditItem With {.Name = "LEGALS CITY"}
        dal.AddCity(city)
        Dim document As DocumentEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            document = ctx.DocumentEntities.Add(New DocumentEntity With {.DocumentNumber = "L-1", .DocumentNumberPadded = "L-1", .ReturnToSelectionName = ""})
            ctx.SaveChanges()
        End Using
        Dim docId = document.DocumentId
        dal.AddLegalEntity(New LegalEntity With {.DocumentId = docId, .SortOrder = 0, .SurveyName = "ZETA SURVEY"})
        dal.AddLegalEntities(New List(Of LegalEntity) From {
            New LegalEntity With {.DocumentId = docId, .SortOrder = 2, .SurveyName = "ALPHA SURVEY", .CityId = city.CityId},
            New LegalEntity With {.DocumentId = docId, .SortOrder = 1, .SurveyName = "MID SURVEY", .Township = "7", .Range = "9", .Section = "3"}})

        Dim legals = dal.GetLegalsByDocumentId(New LegalsCriteria With {.DocumentIdFilter = New List(Of Integer) From {docId}, .MinSortOrder = 1})
        Assert.Equal({1, 2}, legals.Select(Function(l) l.SortOrder.Value))
        Assert.Equal(3, dal.GetLegalsByDocumentIdRange(docId, docId).Count)

        Dim legal = legals.First()
        legal.Notes = "CHANGED"
        dal.UpdateLegal(legal)
        Assert.Equal("CHANGED", dal.GetLegalsByDocumentIdRange(docId, 0).Single(Function(l) l.LegalId = legal.LegalId).Notes)

        Dim names = dal.GetSurveyNamesForDropDown()
        Assert.Equal(names.OrderBy(Function(n) n).ToList(), names)

        Assert.True(dal.IsCityUsedOnDocuments(city.CityId))
        Assert.Equal({docId}, dal.GetDocumentIdsUsingCity(city.CityId))
        Assert.True(dal.IsTRSRecordUsedOnAnyLegals("7", "9", "3"))
        Assert.Contains(dal.GetValidUniqueTRSRecords(), Function(t) t.LegalTownship = "7" AndAlso t.LegalRange = "9" AndAlso t.LegalSection = "3")
    End Sub

    <Fact>
    Public Sub TownshipRangeSection()
        Dim dal As New LegalsDal(ConnectionString)
        Dim trs As New TownshipRangeSectionEntity With {.Township = "05", .Range = "21", .Section = "4", .SectionTemplateID = 2}
        dal.AddTRSEntity(trs)
        dal.AddTRSEntity(New TownshipRangeSectionEntity With {.Township = "5", .Range = "22", .Section = "5"})
        Using ctx As New DocuProDataContext(ConnectionString)
            ctx.GovernmentLotEntities.Add(New GovernmentLotEntity With {.Lot = "1", .TownshipRangeSectionID = trs.TownshipRangeSectionID})
            ctx.SaveChanges()
        End Using

        Dim item = dal.GetTRSGridItems(New TRSCriteria With {.TownshipFilter = "05", .RangeFilter = "21"}).Single()
        Assert.Equal(1, item.GovernmentLotCount)
        Assert.Equal("2", item.SectionTemplateId)


        trs.Section = "6"
        dal.UpdateTRSEntity(trs)
        Assert.Equal("6", dal.GetTRSGridItems(New TRSCriteria With {.TownshipFilter = "05"}).Single().Section)
        dal.DeleteTRS(trs.TownshipRangeSectionID)
        Assert.Empty(dal.GetTRSGridItems(New TRSCriteria With {.TownshipFilter = "05"}))
    End Sub

    <Fact>
    Public Sub MarriageLicenceLookUps()
        Dim dal As New MarriageLicenseDal(ConnectionString)
        Dim license As MarriageLicenseEntity
        Using ctx As New DocuProDataContext(ConnectionString)
            ctx.MarriageGenderEntities.Add(New MarriageGenderEntity With {.DisplayText = "Female", .ExportValue = "F"})
            license = ctx.MarriageLicenseEntities.Add(New MarriageLicenseEntity With {.LicenseNumber = "ML-1", .MasterControlNumber = "MC-1", .IssuedByTitle = "Clerk", .MarriageNotes = ""})
            ctx.MarriageEndReasonEntities.Add(New MarriageEndReasonEntity With {.Reason = "Death"})
            ctx.MarriageEndReasonEntities.Add(New MarriageEndReasonEntity With {.Reason = "Divorce"})
            ctx.MarriageRaceEntities.Add(New MarriageRaceEntity With {.Race = "Other", .SortOrder = 2, .Active = True})
            ctx.MarriageRaceEntities.Add(New MarriageRaceEntity With {.Race = "White", .SortOrder = 1, .Active = True, .ExportValue = 7})
            ctx.MarriageRaceEntities.Add(New MarriageRaceEntity With {.Race = "Old", .SortOrder = 0})
            ctx.MarriageStateEntities.Add(New MarriageStateEntity With {.StateAbbreviation = "UT"})
            ctx.SaveChanges()
        End Using

        Assert.Equal("F", dal.GetGenderEntities().Single().ExportValue)
        Assert.Equal("ML-1", dal.GetLicenseEntity(license.LicenseID).LicenseNumber)
        Assert.True(dal.IsLicenseNumberUsed("ML-1", 0))
        Assert.False(dal.IsLicenseNumberUsed("ML-1", license.LicenseID))
        Assert.True(dal.IsMasterControlNumberUsed("MC-1"))
        Assert.False(dal.IsMasterControlNumberUsed("MC-2"))

        Dim divorce = dal.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonDescription = "Divorce"})
        Assert.Equal(divorce.ReasonID, dal.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonId = divorce.ReasonID}).ReasonID)
        Assert.Null(dal.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonId = divorce.ReasonID, .EndReasonDescription = "Death"}))

        Dim white = dal.GetMarriageRaceEntity(New MarriageRaceCriteria With {.RaceDescription = "White"})
        Assert.Equal(7, dal.GetRaceExportValue(white.RaceID))
        Assert.Equal({"White", "Other"}, dal.GetRaces(False, False).Select(Function(r) r.Race))
        Assert.Equal({"White"}, dal.GetRaces(True, False).Select(Function(r) r.Race))
        Assert.Equal(3, dal.GetRaces(False, True).Count)
        Assert.Equal("UT", dal.GetMarriageStateEntity(New StateCriteria With {.StateAbbreviation = "UT"}).StateAbbreviation)
    End Sub

    <Fact>
    Public Sub MarriageLicenceSettings()
        Dim dal As New MarriageLicenseDal(ConnectionString)
        Dim utah = CInt(MarriageStates.Utah)
        Using ctx As New DocuProDataContext(ConnectionString)
            ctx.MarriageFieldTypeEntities.Add(New MarriageFieldTypeEntity With {.Description = "dropdown"})
            ctx.MarriageStateFieldEntities.Add(New MarriageStateFieldEntity With {.MarriageStateID = utah, .MarriageFieldID = 1, .FieldLabel = "Bride", .MarriageFieldTypeID = 2, .SortOrder = 1, .RequireProcess = True, .WarnProcess = False, .RequireRecord = False, .WarnRecord = False})
            ctx.MarriageStateFieldEntities.Add(New MarriageStateFieldEntity With {.MarriageStateID = utah, .MarriageFieldID = 2, .FieldLabel = "Groom", .MarriageFieldTypeID = 1, .SortOrder = 2, .RequireProcess = False, .WarnProcess = True, .RequireRecord = False, .WarnRecord = False})
            ctx.MarriageStateFieldEntities.Add(New MarriageStateFieldEntity With {.MarriageStateID = utah, .MarriageFieldID = 3, .FieldLabel = "Notes", .MarriageFieldTypeID = 1, .SortOrder = 1, .RequireProcess = False, .WarnProcess = False, .RequireRecord = False, .WarnRecord = False})
            ctx.SaveChanges()
        End Using

        Assert.NotEmpty(dal.GetMarriageFieldTypes())
        Assert.Equal({2, 1}, dal.GetMarriageFieldsForState(MarriageStates.Utah, FieldValidationContexts.Process).Select(Function(f) f.MarriageFieldID))
        Assert.Empty(dal.GetMarriageFieldsForState(MarriageStates.Utah, FieldValidationContexts.Record))

        dal.UpdateMarriageLicenseSettings(New List(Of MarriageStateFieldEntity) From {
            New MarriageStateFieldEntity With {.MarriageStateID = utah, .MarriageFieldID = 3, .RequireRecord = True, .WarnRecord = False, .RequireProcess = False, .WarnProcess = False}})
        Assert.Equal({3}, dal.GetMarriageFieldsForState(MarriageStates.Utah, FieldValidationContexts.Record).Select(Function(f) f.MarriageFieldID))
    End Sub

    <Fact>
    Public Sub PrintQueues()
        Dim dal As New PrintQueueDal(ConnectionString)
        Dim queue As New PrintQueueEntity With {.UserID = 41, .Workstation = "WS-PQ", .PrintQueueStatusID = PrintQueueStatusEnum.Open}
        queue.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9001, .Amount = 2.5D, .Description = "first"})
        queue.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9002, .Amount = 1.25D, .Description = "second"})
        dal.AddPrintQueueEntity(queue)
        dal.AddPrintQueueEntity(New PrintQueueEntity With {.UserID = 41, .Workstation = "WS-PQ", .PrintQueueStatusID = 2})

        Dim open = dal.GetOpenPrintQueueEntity(41, "WS-PQ")
        Assert.Equal(queue.PrintQueueID, open.PrintQueueID)
        Assert.Equal(2, dal.GetPrintQueue(queue.PrintQueueID).PrintQueueItems.Count)
        Assert.Equal(3.75D, dal.GetPrintQueueTotal(queue.PrintQueueID))
        Assert.Equal(0D, dal.GetPrintQueueTotal(-1))
        Dim queues = dal.GetPrintQueues(New PrintQueueCriteria With {.UserIdFilter = 41, .WorkstationFilter = "WS-PQ", .StatusFilter = PrintQueueStatusEnum.Open})
        Assert.Equal({"first", "second"}, queues.Single().PrintQueueItems.Select(Function(i) i.Description).OrderBy(Function(d) d))
        Assert.Equal(2, dal.GetPrintQueues(New PrintQueueCriteria With {.UserIdFilter = 41}).Count)

        ' The entity update adds the new item, syncs the kept one and deletes the dropped one's row.
        Dim kept = open.PrintQueueItems.Single(Function(i) i.DocumentID = 9002)
        kept.Printed = True
        open.PrintQueueItems.Remove(open.PrintQueueItems.Single(Function(i) i.DocumentID = 9001))
        open.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9003, .Amount = 4D})
        open.Notes = "updated"
        dal.UpdatePrintQueueEntity(open)
        Assert.Empty(dal.GetPrintQueueItemsRelatedToDocument(9001))
        Assert.True(dal.GetPrintQueueItemsRelatedToDocument(9002).Single().Printed)
        Assert.Equal(5.25D, dal.GetPrintQueueTotal(queue.PrintQueueID))

        ' The POCO update does the same.
        Dim poco = dal.GetPrintQueues(New PrintQueueCriteria With {.StatusFilter = PrintQueueStatusEnum.Open, .UserIdFilter = 41}).Single()
        Assert.Equal("updated", poco.Notes)
        poco.PrintQueueItems = poco.PrintQueueItems.Where(Function(i) i.DocumentID <> 9003).ToList()
        dal.UpdatePrintQueue(poco)
        Assert.Empty(dal.GetPrintQueueItemsRelatedToDocument(9003))

        Dim item = dal.GetPrintQueueItems(queue.PrintQueueID).Single()
        item.Amount = 3D
        dal.UpdatePrintQueueItemEntity(item)
        Assert.Equal(3D, dal.GetPrintQueueTotal(queue.PrintQueueID))
        dal.DeletePrintQueueItem(item)
        Assert.Empty(dal.GetPrintQueueItems(queue.PrintQueueID))
        dal.DeletePrintQueue(queue.PrintQueueID)
        Assert.Null(dal.GetPrintQueue(queue.PrintQueueID))
    End Sub

End Class
