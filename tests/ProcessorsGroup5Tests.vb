Imports DocuProCommon.Arguments
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports Processors
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The second half of the processors over the DALs (marriage licences, print queues, public printing,
''' return-to addresses, the iDoc sync queue, the iDoc county and master databases), each job through its
''' processor on an in-memory store of this class's own.
''' </summary>
Public Class ProcessorsGroup5Tests

    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ProcessorsGroup5Tests"

    Shared Sub New()
        Using ctx As New DocuProDataContext(ConnectionString) : ctx.Database.CreateIfNotExists() : End Using
    End Sub

    Private Shared Sub _Add(ParamArray rows() As Object)
        Using ctx As New DocuProDataContext(ConnectionString)
            For Each row In rows
                ctx.Set(row.GetType()).Add(row)
            Next
            ctx.SaveChanges()
        End Using
    End Sub

    <Fact>
    Public Sub MarriageLicenceLookUpsAndSettings()
        Dim white As New MarriageRaceEntity With {.Race = "White", .SortOrder = 1, .Active = True, .ExportValue = 7}
        Dim license As New MarriageLicenseEntity With {.LicenseNumber = "ML-G5", .MasterControlNumber = "MC-G5", .IssuedByTitle = "Clerk", .MarriageNotes = ""}
        _Add(white, license, New MarriageGenderEntity With {.DisplayText = "Female", .ExportValue = "F"},
             New MarriageEndReasonEntity With {.Reason = "Divorce"}, New MarriageStateEntity With {.StateAbbreviation = "WY"},
             New MarriageFieldTypeEntity With {.Description = "dropdown"},
             New MarriageStateFieldEntity With {.MarriageStateID = MarriageStates.Wyoming, .MarriageFieldID = 1, .FieldLabel = "Bride", .MarriageFieldTypeID = 1, .SortOrder = 1, .RequireProcess = False, .WarnProcess = False, .RequireRecord = False, .WarnRecord = False})
        Dim processor As New MarriageLicenseProcessor(ConnectionString)

        Assert.Equal("F", processor.GetGenderEntities().Single().ExportValue)
        Assert.Equal("Divorce", processor.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonDescription = "Divorce"}).Reason)
        Assert.Equal("White", processor.GetMarriageRaceEntity(New MarriageRaceCriteria With {.RaceDescription = "White"}).Race)
        Assert.Equal("7", processor.GetRaceExportValue(white.RaceID))
        Assert.Equal({"White"}, processor.GetRaces(True, False).Select(Function(r) r.Race))
        Assert.Equal("WY", processor.GetMarriageStateEntity(New StateCriteria With {.StateAbbreviation = "WY"}).StateAbbreviation.Trim())
        Assert.NotEmpty(processor.GetMarriageFieldTypes())
        Assert.True(processor.IsLicenseNumberUsed("ML-G5", 0))
        Assert.False(processor.IsLicenseNumberUsed("ML-G5", license.LicenseID))
        Assert.True(processor.IsMasterControlNumberUsed("MC-G5"))

        ' Each state's name, in any case, gives its own member; an unknown name gives 0.
        Assert.Equal({1, 2, 3, 4, 6, 7, 5, 0}, {"utah", "ARIZONA", "Oklahoma", "Indiana", "Nebraska", "Virginia", "Wyoming", "Texas"}.Select(Function(s) CInt(processor.GetMarriageStateFromString(s))))

        ' The settings saved for a state decide which of its fields a context requires.
        Assert.Empty(processor.GetMarriageFieldsForState(MarriageStates.Wyoming, FieldValidationContexts.Record))
        processor.UpdateMarriageLicenseSettings(New List(Of MarriageStateFieldEntity) From {
            New MarriageStateFieldEntity With {.MarriageStateID = MarriageStates.Wyoming, .MarriageFieldID = 1, .RequireRecord = True, .WarnRecord = False, .RequireProcess = False, .WarnProcess = False}})
        Assert.Equal({"Bride"}, processor.GetMarriageFieldsForState(MarriageStates.Wyoming, FieldValidationContexts.Record).Select(Function(f) f.FieldLabel))
    End Sub

    <Fact>
    Public Sub PrintQueueIsOpenedSavedListedAndEmptied()
        Dim processor As New PrintQueueProcessor(ConnectionString)
        ' A user without an open queue gets a new unsaved one, which the save adds.
        Dim queue = processor.GetOpenPrintQueueEntity(51, "WS-G5")
        Assert.Equal(0L, queue.PrintQueueID)
        queue.UserID = 51
        queue.Workstation = "WS-G5"
        queue.PrintQueueStatusID = PrintQueueStatusEnum.Open
        queue.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9101, .Amount = 2.5D, .Description = "deed"})
        processor.SavePrintQueueEntity(queue)
        Assert.NotEqual(0L, queue.PrintQueueID)

        ' A saved queue is updated in place.
        Dim open = processor.GetOpenPrintQueueEntity(51, "WS-G5")
        Assert.Equal(queue.PrintQueueID, open.PrintQueueID)
        open.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9102, .Amount = 1D, .Description = "plat"})
        processor.SavePrintQueueEntity(open)
        Assert.Equal(3.5D, processor.GetPrintQueueTotal(queue.PrintQueueID))
        Assert.Equal(2, processor.GetPrintQueue(queue.PrintQueueID).PrintQueueItems.Count)
        Assert.Equal({"deed", "plat"}, processor.GetPrintQueues(New PrintQueueCriteria With {.UserIdFilter = 51}).Single().PrintQueueItems.Select(Function(i) i.Description).OrderBy(Function(d) d))

        Dim item = processor.GetPrintQueueItemsRelatedToDocument(9102).Single()
        item.Amount = 4D
        processor.UpdatePrintQueueItem(item)
        Assert.Equal(6.5D, processor.GetPrintQueueTotal(queue.PrintQueueID))
        processor.DeletePrintQueueItem(item)
        Assert.Equal({9101}, processor.GetPrintQueueItems(queue.PrintQueueID).Select(Function(i) i.DocumentID))
        processor.DeletePrintQueue(queue.PrintQueueID)
        Assert.Null(processor.GetPrintQueue(queue.PrintQueueID))
    End Sub

    <Fact>
    Public Sub PublicPrintingFeeFollowsTheDepartmentsFormulas()
        Dim department As New DepartmentEntity With {.DepartmentName = "Public Printing"}
        Dim structure_ As New FeeStructureEntity With {.Name = "Copies", .Active = True}
        Dim copy As New InstrumentEntity With {.Name = "PP Copy"}
        _Add(department, structure_, copy)
        _Add(New DepartmentInstrumentEntity With {.DepartmentId = department.DepartmentId, .InstrumentID = copy.InstrumentID, .FeeStructureID = structure_.FeeStructureID},
             New FeeItemEntity With {.FeeStructureId = structure_.FeeStructureID, .Name = "Pages", .Formula = "[pages]*0.25[desc]", .Active = True},
             New FeeItemEntity With {.FeeStructureId = structure_.FeeStructureID, .Name = "Certified", .Formula = "IIF([certified], 1.5, 0)", .Active = True})
        Dim processor As New PrintQueueProcessor(ConnectionString)
        Dim args As New CalculatePublicPrintingFeeArgs With {.PublicPrintingDepartmentId = department.DepartmentId, .PublicPrintingInstrumentId = copy.InstrumentID, .Certified = True,
            .DocumentsToPrint = New List(Of PrintingDocument) From {New PrintingDocument With {.PagesToPrintCount = 3}, New PrintingDocument With {.PagesToPrintCount = 5}}}

        Assert.Equal(5D, processor.CalculatePublicPrintingFeesForPrintJob(args))
        Assert.Equal({2.25D, 2.75D}, args.DocumentsToPrint.Select(Function(d) d.PublicPrintingFeeAmount))
        args.Certified = False
        Assert.Equal(2D, processor.CalculatePublicPrintingFeesForPrintJob(args))
        ' An instrument the department has no fee structure for costs nothing.
        args.PublicPrintingInstrumentId = copy.InstrumentID + 1
        Assert.Equal(0D, processor.CalculatePublicPrintingFeesForPrintJob(args))
    End Sub

    <Fact>
    Public Sub ReturnToAddressFollowsItsReceiptItem()
        Dim processor As New ReceiptItemReturnToProcessor(ConnectionString)
        Dim id = processor.AddReceiptItemReturnTo(New ReceiptItemReturnToEntity With {.ReceiptItemID = 5101, .Name = "Title Co", .Address1 = "1 Main", .City = "Fargo", .State = "ND", .Zip = "58102"})
        Assert.Equal(id, processor.GetByReceiptItemId(5101).ReceiptItemReturnToID)
        processor.UpdateReceiptItemReturnTo(New ReceiptItemReturnToEntity With {.ReceiptItemReturnToID = id, .ReceiptItemID = 5101, .Name = "Abstract Co", .Address1 = "2 Main", .City = "Fargo", .State = "ND", .Zip = "58103"})
        Assert.Equal("Abstract Co", processor.GetByReceiptItemId(5101).Name)
        processor.DeleteReceiptItemReturnTo(5101)
        Assert.Null(processor.GetByReceiptItemId(5101))
    End Sub

End Class
