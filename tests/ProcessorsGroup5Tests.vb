Imports DocuProCommon.Arguments
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Processors
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The second half of the processors over the DALs (marriage licences, print queues, public printing,
''' return-to addresses, the iDoc sync queue, the iDoc county and master databases), each job through its
''' processor on an in-memory store of this class's own.
''' </summary>
Public Class ProcessorsGroup5Tests

    ''' <summary>
    ''' Main store for this class; _Add and most processors use it.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ProcessorsGroup5Tests"
    ''' <summary>
    ''' Separate store for the county-side documents and images, used only by iDocCountyProcessor.
    ''' </summary>
    Private Const CountyConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ProcessorsGroup5Tests.iDocCounty"
    ''' <summary>
    ''' Separate store for the master county list, used only by iDocMasterProcessor.
    ''' </summary>
    Private Const MasterConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=ProcessorsGroup5Tests.Master"

    Shared Sub New()
        ' Creates all three stores once, before the first test.
        TestStore.Create(New DocuProDataContext(ConnectionString), New iDocCountyDataContext(CountyConnectionString), New IDocMasterDBContext(MasterConnectionString))
    End Sub

    ''' <summary>
    ''' Adds only to the main store. The county and master tests insert through their processor or
    ''' their own context.
    ''' </summary>
    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    <Fact>
    Public Sub MarriageLicenceLookUpsAndSettings()
        ' White has ExportValue 7, "Other" has none, and "Old" has no Active value. These three
        ' differences drive the GetRaces cases below.
        Dim white As New MarriageRaceEntity With {.Race = "White", .SortOrder = 1, .Active = True, .ExportValue = 7}
        Dim license As New MarriageLicenseEntity With {.LicenseNumber = "ML-G5", .MasterControlNumber = "MC-G5", .IssuedByTitle = "Clerk", .MarriageNotes = ""}
        _Add(white, license, New MarriageGenderEntity With {.DisplayText = "Female", .ExportValue = "F"},
             New MarriageEndReasonEntity With {.Reason = "Divorce"}, New MarriageEndReasonEntity With {.Reason = "Death"}, New MarriageStateEntity With {.StateAbbreviation = "WY"},
             New MarriageRaceEntity With {.Race = "Other", .SortOrder = 2, .Active = True}, New MarriageRaceEntity With {.Race = "Old", .SortOrder = 0},
             New MarriageFieldTypeEntity With {.Description = "dropdown"},
             New MarriageStateFieldEntity With {.MarriageStateID = MarriageStates.Wyoming, .MarriageFieldID = 1, .FieldLabel = "Bride", .MarriageFieldTypeID = 1, .SortOrder = 1, .RequireProcess = False, .WarnProcess = False, .RequireRecord = False, .WarnRecord = False},
             New MarriageStateFieldEntity With {.MarriageStateID = MarriageStates.Wyoming, .MarriageFieldID = 2, .FieldLabel = "Witness", .MarriageFieldTypeID = 2, .SortOrder = 1, .RequireProcess = True, .WarnProcess = False, .RequireRecord = False, .WarnRecord = False},
             New MarriageStateFieldEntity With {.MarriageStateID = MarriageStates.Wyoming, .MarriageFieldID = 3, .FieldLabel = "Groom", .MarriageFieldTypeID = 1, .SortOrder = 2, .RequireProcess = False, .WarnProcess = True, .RequireRecord = False, .WarnRecord = False})
        Dim processor As New MarriageLicenseProcessor(ConnectionString)

        Assert.Equal("F", processor.GetGenderEntities().Single().ExportValue)
        ' The reason is first found by description; its generated ReasonID then drives the id-only
        ' lookup.
        Dim divorce = processor.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonDescription = "Divorce"})
        Assert.Equal("Divorce", processor.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonId = divorce.ReasonID}).Reason)
        ' The criteria combine: the id with another reason's description finds nothing.
        Assert.Null(processor.GetMarriageEndReasonEntity(New MarriageEndReasonCriteria With {.EndReasonId = divorce.ReasonID, .EndReasonDescription = "Death"}))
        Assert.Equal("White", processor.GetMarriageRaceEntity(New MarriageRaceCriteria With {.RaceDescription = "White"}).Race)
        ' The export value 7 comes back as the string "7".
        Assert.Equal("7", processor.GetRaceExportValue(white.RaceID))
        ' Races come by sort order, those with an export value or the inactive ones (no Active value) on request.
        Assert.Equal({"White"}, processor.GetRaces(True, False).Select(Function(r) r.Race))
        ' Active races come in sort order: White (1), then Other (2).
        Assert.Equal({"White", "Other"}, processor.GetRaces(False, False).Select(Function(r) r.Race))
        ' Allowing inactive ones adds Old, which comes first because of its SortOrder 0.
        Assert.Equal({"Old", "White", "Other"}, processor.GetRaces(False, True).Select(Function(r) r.Race))
        ' The abbreviation is compared after Trim, so padding in the stored value does not matter.
        Assert.Equal("WY", processor.GetMarriageStateEntity(New StateCriteria With {.StateAbbreviation = "WY"}).StateAbbreviation.Trim())
        Assert.NotEmpty(processor.GetMarriageFieldTypes())
        ' With 0 as the second argument, any licence using "ML-G5" counts.
        Assert.True(processor.IsLicenseNumberUsed("ML-G5", 0))
        ' Passing the licence's own id leaves that licence out, so a licence does not clash with
        ' its own number.
        Assert.False(processor.IsLicenseNumberUsed("ML-G5", license.LicenseID))
        Assert.True(processor.IsMasterControlNumberUsed("MC-G5"))

        ' Each state's name, in any case, gives its own member; an unknown name gives 0.
        Assert.Equal({1, 2, 3, 4, 6, 7, 5, 0}, {"utah", "ARIZONA", "Oklahoma", "Indiana", "Nebraska", "Virginia", "Wyoming", "Texas"}.Select(Function(s) CInt(processor.GetMarriageStateFromString(s))))

        ' The settings saved for a state decide which of its fields a context requires or warns of, by field type, then sort order.
        Assert.Equal({"Groom", "Witness"}, processor.GetMarriageFieldsForState(MarriageStates.Wyoming, FieldValidationContexts.Process).Select(Function(f) f.FieldLabel))
        ' Before the update, no Wyoming field is required or warned of on Record.
        Assert.Empty(processor.GetMarriageFieldsForState(MarriageStates.Wyoming, FieldValidationContexts.Record))
        processor.UpdateMarriageLicenseSettings(New List(Of MarriageStateFieldEntity) From {
            New MarriageStateFieldEntity With {.MarriageStateID = MarriageStates.Wyoming, .MarriageFieldID = 1, .RequireRecord = True, .WarnRecord = False, .RequireProcess = False, .WarnProcess = False}})
        Assert.Equal({"Bride"}, processor.GetMarriageFieldsForState(MarriageStates.Wyoming, FieldValidationContexts.Record).Select(Function(f) f.FieldLabel))
    End Sub

    <Fact>
    Public Sub PrintQueueIsOpenedSavedListedAndEmptied()
        ' A user with no open queue on a workstation gets a new, unsaved queue, which the first
        ' save inserts.
        Dim processor As New PrintQueueProcessor(ConnectionString)
        ' A user without an open queue gets a new unsaved one, which the save adds.
        Dim queue = processor.GetOpenPrintQueueEntity(51, "WS-G5")
        Assert.Equal(0L, queue.PrintQueueID)
        ' The caller sets the owner, workstation and Open status before saving; the returned queue
        ' is not pre-filled for the save.
        queue.UserID = 51
        queue.Workstation = "WS-G5"
        queue.PrintQueueStatusID = PrintQueueStatusEnum.Open
        queue.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9101, .Amount = 2.5D, .Description = "deed"})
        processor.SavePrintQueueEntity(queue)
        ' Saving inserts the queue and writes the generated id back onto it.
        Assert.NotEqual(0L, queue.PrintQueueID)
        processor.SavePrintQueueEntity(New PrintQueueEntity With {.UserID = 51, .Workstation = "WS-G5", .PrintQueueStatusID = 2})

        ' A saved queue is updated in place.
        Dim open = processor.GetOpenPrintQueueEntity(51, "WS-G5")
        Assert.Equal(queue.PrintQueueID, open.PrintQueueID)
        open.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9102, .Amount = 1D, .Description = "plat"})
        processor.SavePrintQueueEntity(open)
        ' The total of the two items is 2.5 + 1 = 3.5.
        Assert.Equal(3.5D, processor.GetPrintQueueTotal(queue.PrintQueueID))
        Assert.Equal(2, processor.GetPrintQueue(queue.PrintQueueID).PrintQueueItems.Count)
        Assert.Equal({"deed", "plat"}, processor.GetPrintQueues(New PrintQueueCriteria With {.UserIdFilter = 51, .WorkstationFilter = "WS-G5", .StatusFilter = PrintQueueStatusEnum.Open}).Single().PrintQueueItems.Select(Function(i) i.Description).OrderBy(Function(d) d))
        ' With only the user filter, the queues are counted whatever their status: the open one
        ' and the status-2 one.
        Assert.Equal(2, processor.GetPrintQueues(New PrintQueueCriteria With {.UserIdFilter = 51}).Count)

        ' Items are found by DocumentID across queues; 9102 has exactly one.
        Dim item = processor.GetPrintQueueItemsRelatedToDocument(9102).Single()
        item.Amount = 4D
        processor.UpdatePrintQueueItem(item)
        ' After the plat item's amount is raised to 4, the total is 2.5 + 4 = 6.5.
        Assert.Equal(6.5D, processor.GetPrintQueueTotal(queue.PrintQueueID))
        processor.DeletePrintQueueItem(item)
        ' Only the deed item (9101) is left after the plat item is deleted.
        Assert.Equal({9101}, processor.GetPrintQueueItems(queue.PrintQueueID).Select(Function(i) i.DocumentID))

        ' An update drops the items the queue no longer holds and copies the kept ones' changes; so does the update of the listed queue.
        Dim kept = processor.GetPrintQueue(queue.PrintQueueID)
        kept.PrintQueueItems.Single().Printed = True
        kept.PrintQueueItems.Add(New PrintQueueItemEntity With {.DocumentID = 9103, .Amount = 4D})
        ' The first save adds 9103 and writes the Printed flag of the kept deed item.
        processor.SavePrintQueueEntity(kept)
        kept.PrintQueueItems.Remove(kept.PrintQueueItems.Single(Function(i) i.DocumentID = 9103))
        ' The second save, with 9103 removed from the list, deletes that item's row.
        processor.SavePrintQueueEntity(kept)
        Assert.Empty(processor.GetPrintQueueItemsRelatedToDocument(9103))
        Assert.True(processor.GetPrintQueueItemsRelatedToDocument(9101).Single().Printed)
        Dim listed = processor.GetPrintQueues(New PrintQueueCriteria With {.UserIdFilter = 51, .StatusFilter = PrintQueueStatusEnum.Open}).Single()
        ' The listed queue is the POCO PrintQueue, whose items are PrintQueueItem. Giving it an
        ' empty list makes UpdatePrintQueue delete every item row.
        listed.PrintQueueItems = New List(Of PrintQueueItem)
        processor.UpdatePrintQueue(listed)
        Assert.Empty(processor.GetPrintQueueItems(queue.PrintQueueID))
        processor.DeletePrintQueue(queue.PrintQueueID)
        Assert.Null(processor.GetPrintQueue(queue.PrintQueueID))
        ' For a deleted queue, GetPrintQueue returns Nothing and the total is 0 rather than an
        ' error.
        Assert.Equal(0D, processor.GetPrintQueueTotal(queue.PrintQueueID))
    End Sub

    <Fact>
    Public Sub PublicPrintingFeeFollowsTheDepartmentsFormulas()
        Dim department As New DepartmentEntity With {.DepartmentName = "Public Printing"}
        Dim structure_ As New FeeStructureEntity With {.Name = "Copies", .Active = True}
        Dim copy As New InstrumentEntity With {.Name = "PP Copy"}
        _Add(department, structure_, copy)
        ' The instrument links to the fee structure through the department, and each active fee
        ' item adds a formula per document. The [desc] token in the Pages formula adds nothing to
        ' the amounts asserted below.
        _Add(New DepartmentInstrumentEntity With {.DepartmentId = department.DepartmentId, .InstrumentID = copy.InstrumentID, .FeeStructureID = structure_.FeeStructureID},
             New FeeItemEntity With {.FeeStructureId = structure_.FeeStructureID, .Name = "Pages", .Formula = "[pages]*0.25[desc]", .Active = True},
             New FeeItemEntity With {.FeeStructureId = structure_.FeeStructureID, .Name = "Certified", .Formula = "IIF([certified], 1.5, 0)", .Active = True})
        Dim processor As New PrintQueueProcessor(ConnectionString)
        ' Certified is on, and there are two documents of 3 and 5 pages.
        Dim args As New CalculatePublicPrintingFeeArgs With {.PublicPrintingDepartmentId = department.DepartmentId, .PublicPrintingInstrumentId = copy.InstrumentID, .Certified = True,
            .DocumentsToPrint = New List(Of PrintingDocument) From {New PrintingDocument With {.PagesToPrintCount = 3}, New PrintingDocument With {.PagesToPrintCount = 5}}}

        ' 3 pages give 3 × 0.25 + 1.5 = 2.25 and 5 pages give 1.25 + 1.5 = 2.75, for a total of 5.
        Assert.Equal(5D, processor.CalculatePublicPrintingFeesForPrintJob(args))
        ' Each document's own amount is written back onto its PublicPrintingFeeAmount.
        Assert.Equal({2.25D, 2.75D}, args.DocumentsToPrint.Select(Function(d) d.PublicPrintingFeeAmount))
        args.Certified = False
        ' Without certification the Certified formula gives 0, leaving 0.75 + 1.25 = 2.
        Assert.Equal(2D, processor.CalculatePublicPrintingFeesForPrintJob(args))
        ' An instrument the department has no fee structure for costs nothing.
        args.PublicPrintingInstrumentId = copy.InstrumentID + 1
        Assert.Equal(0D, processor.CalculatePublicPrintingFeesForPrintJob(args))
    End Sub

    <Fact>
    Public Sub ReturnToAddressFollowsItsReceiptItem()
        Dim processor As New ReceiptItemReturnToProcessor(ConnectionString)
        ' Add returns the generated ReceiptItemReturnToID.
        Dim id = processor.AddReceiptItemReturnTo(New ReceiptItemReturnToEntity With {.ReceiptItemID = 5101, .Name = "Title Co", .Address1 = "1 Main", .City = "Fargo", .State = "ND", .Zip = "58102", .Source = "Counter", .ReturnMethod = "Mail"})
        Assert.Equal(id, processor.GetByReceiptItemId(5101).ReceiptItemReturnToID)
        ' The update is matched by ReceiptItemReturnToID, and the given field values replace the
        ' stored ones.
        processor.UpdateReceiptItemReturnTo(New ReceiptItemReturnToEntity With {.ReceiptItemReturnToID = id, .ReceiptItemID = 5101, .Name = "Abstract Co", .Address1 = "2 Main", .City = "Fargo", .State = "ND", .Zip = "58103", .Source = "eRecording", .ReturnMethod = "Email"})
        Dim updated = processor.GetByReceiptItemId(5101)
        Assert.Equal({"Abstract Co", "eRecording", "Email"}, {updated.Name, updated.Source, updated.ReturnMethod})
        ' The delete takes the receipt item id (5101), not the return-to id.
        processor.DeleteReceiptItemReturnTo(5101)
        Assert.Null(processor.GetByReceiptItemId(5101))
    End Sub

    <Fact>
    Public Sub PublicPrintingDepartmentAccessFollowsTheOptionAndTheUsersDepartments()
        Dim department As New DepartmentEntity With {.DepartmentName = "Copies Desk"}
        _Add(department)
        ' The option stores the public printing department's id as a string. User 71 belongs to
        ' that department, though not as the default department.
        _Add(New OptionEntity With {.OptionKey = "public_printing_department", .OptionValue = CStr(department.DepartmentId)},
             New UserDepartmentEntity With {.UserId = 71, .DepartmentId = department.DepartmentId, .IsDefaultDepartment = False})
        Dim processor As New PublicPrintingProcessor(ConnectionString)

        ' The answer also carries the department's id and name from the option and the department
        ' row.
        Dim allowed = processor.DoesUserHaveAccessToPublicPrintingDepartment(71)
        Assert.True(allowed.CanAccessPublicPrintingDepartment)
        Assert.Equal(CLng(department.DepartmentId), allowed.PublicPrintingDepartmentId)
        Assert.Equal("Copies Desk", allowed.PublicPrintingDepartmentName)
        ' User 72 has no link to the department, so access is refused.
        Assert.False(processor.DoesUserHaveAccessToPublicPrintingDepartment(72).CanAccessPublicPrintingDepartment)
    End Sub

    <Fact>
    Public Sub SyncQueueIsFilledFromChangesAndRemovalsAndReadBackAsArgs()
        Dim resourcePath = Path.Combine(Path.GetTempPath(), "ProcessorsGroup5Tests")
        Directory.CreateDirectory(Path.Combine(resourcePath, "Images", "2026"))
        File.WriteAllBytes(Path.Combine(resourcePath, "Images", "2026", "sync.tif"), {1, 2, 3})
        ' The department, instrument and image type all have their export flags set, so the
        ' document and its image are eligible for the queue.
        Dim department As New DepartmentEntity With {.DepartmentName = "Sync Dept", .ExportToiDoc = True}
        Dim instrument As New InstrumentEntity With {.Name = "Sync Deed", .ExportToiDoc = True}
        Dim imageType As New ImageTypeEntity With {.Name = "Sync Page", .IsPrivate = False, .ExportToiDoc = True}
        _Add(department, instrument, imageType, New OptionEntity With {.OptionKey = "resource_path", .OptionValue = resourcePath})
        ' LastModifiedDateTime is Now, which is later than the LastSyncDateTime of an hour ago, so
        ' the document counts as changed.
        Dim document As New DocumentEntity With {.DocumentNumber = "S-1", .DocumentNumberPadded = "S-1", .ReturnToSelectionName = "", .DepartmentId = department.DepartmentId, .LastModifiedDateTime = Now}
        _Add(document)
        Dim image As New ImageEntity With {.DocumentId = document.DocumentId, .RelativePath = "2026", .Filename = "sync.tif", .PageNumber = 1, .ImageTypeId = imageType.ImageTypeId, .LastModified = Now}
        _Add(image, New DocumentInstrumentEntity With {.DocumentId = document.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True},
             New EventLogEntity With {.Title = "Document Deleted", .Details = "Document S-0 deleted", .ItemId = 7701, .EventDateTime = Now})

        Dim processor As New RecordSyncQueueProcessor(ConnectionString)
        processor.PopulateRecordSyncQueue(New iDocExportCriteria With {.LastSyncDateTime = Now.AddHours(-1)})
        ' The queue is read back as args for the customer key "PINE".
        Dim args = processor.GetRecordSyncQueueProcessArgs("PINE", False)

        ' Three entries come back: the document, its image and the removal.
        Assert.Equal(3, args.Count)
        ' The document's own entry is the one with no ImageID.
        Dim documentArgs = args.Single(Function(a) a.SyncQueueRecord.DocumentID = document.DocumentId AndAlso a.SyncQueueRecord.ImageID Is Nothing)
        Assert.Equal(CInt(SyncActions.AddOrUpdate), documentArgs.SyncQueueRecord.ActionID)
        Assert.Equal("Sync Dept", documentArgs.DocumentArgs.Document.Department)
        Dim imageArgs = args.Single(Function(a) a.SyncQueueRecord.ImageID.HasValue).ImageArgs
        Assert.Equal(Convert.ToBase64String({1, 2, 3}), imageArgs.ImageAsBase64String)
        Assert.Equal("S-1", imageArgs.DocumentNumber)
        Dim removal = args.Single(Function(a) a.SyncQueueRecord.DocumentID = 7701)
        Assert.Equal(CInt(SyncActions.Remove), removal.SyncQueueRecord.ActionID)
        Assert.Equal("S-0", removal.DocumentArgs.Document.Number)

        ' A checked item keeps its row with the answer; removed items leave the queue.
        processor.MarkItemAsChecked(removal.SyncQueueRecord, removal.SyncQueueIdsForItem, "Not on iDoc")
        ' Every entry except the removal is deleted through its SyncQueueIdsForItem. The removal
        ' that was marked as checked remains, carrying the given response message.
        processor.RemoveRecords(args.Where(Function(a) a IsNot removal).SelectMany(Function(a) a.SyncQueueIdsForItem).ToList())
        Assert.Equal("Not on iDoc", processor.GetRecordSyncQueueProcessArgs("PINE", False).Single().SyncQueueRecord.ResponseMessage)
    End Sub

    <Fact>
    Public Sub SyncClockAsksTheTimeServerTheSettingNames()
        Dim port As Integer
        ' Binding to port 0 gets a free loopback port; the probe is closed so the time server can
        ' take that port.
        Using probe As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            port = CType(probe.Client.LocalEndPoint, IPEndPoint).Port
        End Using
        ' Reaches the processors assembly's settings through reflection, so that TimeServer can
        ' point at this port.
        Dim settings = CType(GetType(RecordSyncQueueProcessor).Assembly.GetType("Processors.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        settings("TimeServer") = "127.0.0.1:" & port
        Try
            ' The server's clock runs three days ahead. CurrentDateTime landing within a minute of
            ' Now plus three days shows the value came from this server, and RequestCount 1 shows
            ' a single query.
            Using server As New TimeServer.TimeServer(port, 0) With {.Offset = TimeSpan.FromDays(3)}
                server.Start()
                Assert.InRange(New RecordSyncQueueProcessor(ConnectionString).CurrentDateTime, Now.AddDays(3).AddMinutes(-1), Now.AddDays(3).AddMinutes(1))
                Assert.Equal(1, server.RequestCount)
            End Using
        Finally
            ' Finally resets TimeServer, so tests that run later do not use this port.
            settings("TimeServer") = "127.0.0.1"
        End Try
    End Sub

    <Fact>
    Public Sub IDocCountyDocumentsAndImagesAreFoundByEitherKey()
        Dim processor As New iDocCountyProcessor(CountyConnectionString)
        Dim document As New DocuProCommon.Entities.iDocCounty.DocumentEntity With {.DocumentProDocumentId = 8101, .DocumentNumber = "C-1", .Department = "Land"}
        processor.InsertDocument(document)
        ' With empty number and department, the document is found by its DocumentProDocumentId
        ' 8101.
        Assert.Equal("C-1", processor.GetDocument(8101, "", "").DocumentNumber)
        Assert.Equal(document.DocumentId, processor.GetDocument(0, "C-1", "Land").DocumentId)
        ' A lookup by number needs the department to match too: "C-1" in Plats finds nothing.
        Assert.Null(processor.GetDocument(0, "C-1", "Plats"))
        ' GetDocumentId takes number, department, then id: the reverse order of GetDocument.
        Assert.Equal(document.DocumentId, processor.GetDocumentId("", "", 8101))
        Assert.Equal(document.DocumentId, processor.GetDocumentId("C-1", "Land", 0))

        Dim image As New DocuProCommon.Entities.iDocCounty.ImageEntity With {.DocId = document.DocumentId, .RelativePath = "2026", .Filename = "c1.tif", .PageNumber = 1}
        processor.InsertImage(image)
        image.PageNumber = 2
        ' UpdateImage writes the new page number 2, which the GetImage lookup by page then
        ' matches.
        processor.UpdateImage(image)
        Assert.Equal(image.ImageId, processor.GetImage(document.DocumentId, "2026", "c1.tif", 2).ImageId)
        Assert.Equal({"c1.tif"}, processor.GetDocumentImages(document.DocumentId).Select(Function(i) i.Filename))
        ' UpdateDocument, RemoveDocumentAndRelatedRecords and RemoveImageRecord send raw T-SQL: tested with the raw-SQL stand-in.
    End Sub

    <Fact>
    Public Sub IDocMasterAnswersFromTheMasterDatabaseItIsGiven()
        Using ctx As New IDocMasterDBContext(MasterConnectionString)
            ctx.CountyEntities.Add(New DocuProCommon.Entities.iDocMaster.CountyEntity With {.Name = "Pine", .State = "ND", .Key = "PINE-G5", .GisUrl = "",
                .DatabaseServer = "127.0.0.1", .DatabaseName = "iDocPine", .ImagePath = "/srv/pine"})
            ctx.SaveChanges()
        End Using
        Dim processor As New iDocMasterProcessor(MasterConnectionString)

        ' The county is looked up by its Key, "PINE-G5".
        Assert.NotEqual(0, processor.GetCustomerId("PINE-G5"))
        Assert.Equal("/srv/pine", processor.GetCountyImagePath("PINE-G5"))
        ' The county connection string is built from the row's DatabaseServer and DatabaseName,
        ' with the user DocuProServer and integrated security off.
        Dim builder As New SqlClient.SqlConnectionStringBuilder(processor.GetCountyConnectionString("PINE-G5"))
        Assert.Equal({"127.0.0.1", "iDocPine", "DocuProServer"}, {builder.DataSource, builder.InitialCatalog, builder.UserID})
        Assert.False(builder.IntegratedSecurity)
        ' An unknown key yields an empty string rather than Nothing.
        Assert.Equal("", processor.GetCountyConnectionString("NONE"))
    End Sub

End Class
