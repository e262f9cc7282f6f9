Imports DocuProCommon.Arguments
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.DAL
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The jobs of the users, utilities, workflow and iDoc DALs on their own in-memory stores (the iDoc master
''' DAL on the named store its parameterless constructor reads).
''' </summary>
Public Class DalGroup6Tests

    ''' <summary>
    ''' Every context and DAL built from this string reaches one in-process store instance, and the
    ''' tests rely on that. Rows added through _Add are read back by DALs and contexts created later
    ''' with the same string. Rows from all tests of the class share the store, so each test looks
    ''' rows up by names of its own.
    ''' </summary>
    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup6Tests"
    ''' <summary>
    ''' The county context gets an instance of its own, so county documents and options never mix
    ''' with the recording tables.
    ''' </summary>
    Private Const CountyConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=DalGroup6County"

    ''' <summary>
    ''' Runs once, before the first test of the class, and creates the three stores together. The
    ''' master context is built without a connection string, matching the parameterless
    ''' iDocMasterDal that reads it later.
    ''' </summary>
    Shared Sub New()
        TestStore.Create(New DocuProDataContext(ConnectionString), New iDocCountyDataContext(CountyConnectionString), New IDocMasterDBContext())
    End Sub

    ''' <summary>
    ''' Stores one entity in the recording store and returns element 0 of what TestStore.Add gives
    ''' back. The tests read generated keys such as UserId and RoleId from that returned entity and
    ''' use them to link the rows that follow.
    ''' </summary>
    Private Shared Function _Add(Of T As Class)(entity As T) As T
        Return TestStore.Add(ConnectionString, entity)(0)
    End Function

    ''' <summary>
    ''' The address goes in with surrounding spaces and mixed case, but every later call (exists,
    ''' listing, last-used update and removal) uses the trimmed lower-case form. So the add must
    ''' normalise the address before storing it, or none of those calls would match.
    ''' </summary>
    <Fact>
    Public Sub UserEmailAddressesAreKeptTrimmedAndLowerCase()
        Dim dal As New UserDal(ConnectionString)
        Dim user = _Add(New UserEntity With {.UserName = "mailer", .Active = True})
        dal.AddUserEmailAddress(user.UserId, " Clerk@County.GOV ")
        Assert.True(dal.DoesUserEmailAddressExist(user.UserId, "clerk@county.gov"))
        Assert.Equal("clerk@county.gov", dal.GetUserEmailAddressListing(user.UserId).Single().DisplayText)
        dal.UpdateUserEmailAddressLastUsed(user.UserId, "clerk@county.gov")
        dal.RemoveUserEmailAddress(user.UserId, "clerk@county.gov")
        Assert.Empty(dal.GetUserEmailAddressListing(user.UserId))
    End Sub

    <Fact>
    Public Sub UserRolesDepartmentsAndSignature()
        Dim dal As New UserDal(ConnectionString)
        Dim clerk = _Add(New UserEntity With {.UserName = "roleclerk", .Active = True, .TrackPrinting = True, .PublicPrinting = True})
        ' An inactive user with no printing flags must be left out of GetUsersWithRoles and of the
        ' tracking-prints selection. The tracking-prints check does not tell which of the two
        ' reasons excludes it, since this user has both. GetUser by its name gives Nothing, while
        ' GetUserId still returns its key.
        Dim gone = _Add(New UserEntity With {.UserName = "roleretired", .Active = False})
        Dim role = _Add(New RoleEntity With {.RoleName = "Indexer"})
        ' Department 4 is only a number on the link row; GetUserDepartments returns it both by
        ' user id and by user name.
        _Add(New UserDepartmentEntity With {.UserId = clerk.UserId, .DepartmentId = 4, .IsDefaultDepartment = True})

        dal.AddUserRole(clerk.UserId, role.RoleId)
        Assert.True(dal.DoesUserRoleExist(clerk.UserId, role.RoleId))
        Dim withRoles = dal.GetUsersWithRoles()
        Assert.Equal("Indexer", withRoles.Single(Function(u) u.UserId = clerk.UserId).Roles.Single().RoleName)
        Assert.DoesNotContain(withRoles, Function(u) u.UserId = gone.UserId)
        Assert.Contains(dal.GetUsersForSelection(New UserCriteria With {.OnlyTrackingPrintsUsers = True}), Function(i) i.Value = clerk.UserId)
        Assert.DoesNotContain(dal.GetUsersForSelection(New UserCriteria With {.OnlyTrackingPrintsUsers = True}), Function(i) i.Value = gone.UserId)
        Assert.Equal({4}, dal.GetUserDepartments(clerk.UserId))
        ' The name is given in upper case against the stored "roleclerk", so the name lookup
        ' ignores case.
        Assert.Equal({4}, dal.GetUserDepartments("ROLECLERK"))
        Assert.True(dal.CanUserAccessDepartment(clerk.UserId, 4))
        Assert.True(dal.IsPublicPrintingUser(clerk.UserId))
        Assert.Null(dal.GetUser("roleretired"))
        Assert.Equal(gone.UserId, dal.GetUserId("roleretired"))
        dal.SaveEmailSignature(clerk.UserId, "County Clerk")
        Assert.Equal("County Clerk", dal.GetEmailSignature(clerk.UserId))
        dal.RemoveUserRole(clerk.UserId, role.RoleId)
        Assert.False(dal.DoesUserRoleExist(clerk.UserId, role.RoleId))
    End Sub

    <Fact>
    Public Sub UserAuthorizationByIdAndByName()
        Dim dal As New UserDal(ConnectionString)
        Dim user = _Add(New UserEntity With {.UserName = "dashuser", .Active = True})
        Dim other = _Add(New UserEntity With {.UserName = "plainuser", .Active = True})
        Dim role = _Add(New RoleEntity With {.RoleName = "Dashboards"})
        _Add(New UserRoleEntity With {.UserId = user.UserId, .RoleId = role.RoleId})
        ' Authorisation goes from user to role through UserRoleEntity, then from role to key
        ' through RoleKeyEntity. Only "dash_view_shared" is linked, so another key, or a user
        ' without the role, gets False.
        _Add(New RoleKeyEntity With {.RoleId = role.RoleId, .KeyId = "dash_view_shared"})

        Assert.True(dal.IsUserAuthorized(user.UserId, "dash_view_shared"))
        Assert.False(dal.IsUserAuthorized(user.UserId, "dash_add_dashboard"))
        Assert.False(dal.IsUserAuthorized(other.UserId, "dash_view_shared"))
        ' The string overload accepts either a user name or the user id written as text, and an
        ' unknown name yields False rather than an exception.
        Assert.True(dal.IsUserAuthorized("dashuser", "dash_view_shared"))
        Assert.True(dal.IsUserAuthorized(CStr(user.UserId), "dash_view_shared"))
        Assert.False(dal.IsUserAuthorized("nobody", "dash_view_shared"))
    End Sub

    <Fact>
    Public Sub EventLogEntryResolvesTheUserByName()
        Dim user = _Add(New UserEntity With {.UserName = "logger", .Active = True})
        ' The name is upper case against the stored "logger", and UserId is left unset.
        ' AddEventLog must find the user while ignoring case and write the id back into this same
        ' args object, which the next assertion reads.
        Dim args As New EventLogArgs With {.UserName = "LOGGER", .Title = "Group6 Event", .Details = "details", .ItemId = 77, .ItemType = 2, .Workstation = "WS1"}
        Call New UtilitiesDal(ConnectionString).AddEventLog(args)
        Assert.Equal(user.UserId, args.UserId)
        ' A fresh context reads the row back, so the assertions check what was saved. That means
        ' the resolved user, the item id and an event time filled in by the DAL, since the args
        ' carry no time.
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim entry = ctx.EventLogEntities.Single(Function(e) e.Title = "Group6 Event")
            Assert.Equal(user.UserId, entry.UserId)
            Assert.Equal(77, entry.ItemId)
            Assert.True(entry.EventDateTime.HasValue)
        End Using
    End Sub

    <Fact>
    Public Sub ExportProfilesPerWorkstation()
        Dim dal As New UtilitiesDal(ConnectionString)
        Dim first As New ExportProfileEntity With {.Name = "Nightly", .Workstation = "EXP-A"}
        ' The key is later read from first itself, so AddExportProfile fills ProfileID on the
        ' entity passed in.
        dal.AddExportProfile(first)
        dal.AddExportProfile(New ExportProfileEntity With {.Name = "Abstract", .Workstation = "EXP-B"})
        ' WorkstationFilter keeps only EXP-A's profile. IncludeWorkstationNameInListItemText makes
        ' the text "Name - Workstation", here "Nightly - EXP-A".
        Dim items = dal.GetExportProfileComboBoxItems(New ExportProfileCriteria With {.WorkstationFilter = "EXP-A", .IncludeWorkstationNameInListItemText = True})
        Assert.Equal("Nightly - EXP-A", items.Single().DisplayText)
        ' ExcludedWorkstation works the other way and drops every profile of EXP-A from the list.
        Assert.DoesNotContain(dal.GetExportProfileComboBoxItems(New ExportProfileCriteria With {.ExcludedWorkstation = "EXP-A"}), Function(i) i.Value = first.ProfileID)
    End Sub

    <Fact>
    Public Sub ServerAndWorkstationInventory()
        Dim dal As New UtilitiesDal(ConnectionString)
        dal.AddDocuProServerInfo(New DPServerInfoArgs With {.ServerName = "DP1", .ServerIP = "127.0.0.1", .DocuProServerVersion = "1.0", .OperatingSystem = "Linux", .SQLServerName = "SQL1", .SQLServerVersion = "15", .CPU = "4", .Memory = "8 GB", .FreeDiskSpace = "1 TB"})
        Assert.True(dal.DoesServerInfoRecordExists())
        ' The update args carry no server name or address, yet the single server row ends up with
        ' version 2.0, so the update does not pick the row by name.
        dal.UpdateDocuProServerInfo(New DPServerInfoArgs With {.DocuProServerVersion = "2.0", .OperatingSystem = "Linux", .SQLServerName = "SQL1", .SQLServerVersion = "15", .CPU = "8", .Memory = "8 GB", .FreeDiskSpace = "1 TB"})
        Using ctx As New DocuProDataContext(ConnectionString)
            Assert.Equal("2.0", ctx.ServerInfoEntities.Single().DocuProServerVersion)
        End Using

        ' IsInternetConnected is passed as the text "True" and read back from the row as the
        ' Boolean True, so the DAL converts the value on the way in.
        Dim args As New UpdateWorkstationDetailsArgs With {.WindowsUser = "clerk", .WorkstationName = "FRONT-1", .DocuProVersion = "1.0", .IsInternetConnected = "True", .MaxDotNetVersion = "4.8",
            .OperatingSystem = "Linux", .Memory = "8 GB", .CPU = "4", .ScreenResolution = "1920x1080", .CPUArchitechture = "x64", .ComputerDescription = "front", .Domain = "COUNTY", .ShellVersion = "1"}
        dal.AddWorkstationDetails(args)
        ' Existence is tested by the pair of Windows user and workstation name.
        Assert.True(dal.DoesWorkstationInformationRecordExist("clerk", "FRONT-1"))
        ' Reusing the same args keeps the user and workstation name and changes only the version,
        ' which is the value checked after the update.
        args.DocuProVersion = "1.1"
        dal.UpdateWorkstationDetails(args)
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim row = ctx.WorkstationDetailEntities.Single(Function(w) w.WorkstationName = "FRONT-1")
            Assert.Equal("1.1", row.DocuProVersion)
            Assert.True(row.IsInternetConnected)
        End Using
        Assert.Contains("FRONT-1", dal.GetWorkstationNames())
    End Sub

    <Fact>
    Public Sub ZipCodesAndLookups()
        Dim dal As New UtilitiesDal(ConnectionString)
        Dim zip As New ZipCodeEntity With {.Zip = "82001", .City = "Cheyene", .State = "WY"}
        dal.AddZipCode(zip)
        ' Without an id, every row with this zip counts, so the freshly added zip is in use.
        Assert.True(dal.IsZipCodeInUse(New ZipCodeEntity With {.Zip = "82001"}))
        ' Passing the zip's own id leaves its row out, so a record is not in conflict with itself.
        ' ZipCodeId is read after AddZipCode, so the add fills it.
        Assert.False(dal.IsZipCodeInUse(New ZipCodeEntity With {.Zip = "82001"}, zip.ZipCodeId))
        dal.DeleteZipCode(zip)
        Assert.Null(dal.GetZipCodeEntity("82001"))

        Dim wyoming = _Add(New StateEntity With {.Abbreviation = "WY", .Name = "Wyoming", .Entry = "Wyoming"})
        ' The text is the abbreviation, two spaces, a hyphen, a space and the upper-cased name:
        ' "WY" + "  - " + "WYOMING".
        Assert.Equal("WY  - WYOMING", dal.GetStatesForSelection_AbbreviationAndName().Single(Function(s) s.StateId = wyoming.StateID).AbbreviationAndNameCaps)
        _Add(New OptionEntity With {.OptionKey = "clerk_name", .OptionValue = "Default Clerk"})
        ' With no date given, GetRegistrarOnDate returns the clerk_name option value.
        Assert.Equal("Default Clerk", dal.GetRegistrarOnDate(Nothing))
    End Sub

    <Fact>
    Public Sub WorkflowStateTasksOptionsAndAccess()
        Dim dal As New WorkflowDal(ConnectionString)
        ' ReportSort runs against insertion order (Index 2, Verify 1). The later index comparison
        ' therefore shows that GetWorkflowTasks sorts by ReportSort, with Verify first.
        Dim index = _Add(New WorkflowTaskEntity With {.TaskName = "Index", .Type = 1, .ReportSort = 2})
        Dim verify = _Add(New WorkflowTaskEntity With {.TaskName = "Verify", .Type = 2, .ReportSort = 1})
        Dim schema = _Add(New WorkflowSchemaEntity With {.SchemaName = "Group6 Schema"})
        _Add(New WorkflowSchemaEntity With {.SchemaName = "Group6 Other"})
        _Add(New WorkflowSchemaTaskEntity With {.SchemaId = schema.SchemaId, .TaskId = verify.TaskId})
        Dim instrument = _Add(New InstrumentEntity With {.Name = "Workflow Deed", .ERecordingSchemaId = schema.SchemaId})
        ' A pending event log row that links item 9001 to the Index task is what gives the
        ' document its current state.
        _Add(New EventLogEntity With {.ItemId = 9001, .WorkflowTaskId = index.TaskId, .Title = "Pending"})
        _Add(New WorkflowTaskOptionEntity With {.OptionName = "Group6Option"})
        _Add(New WorkflowFieldEntity With {.FieldKey = "grantor", .MinAutoIndexConfidence = 80})
        Dim user = _Add(New UserEntity With {.UserName = "flowuser", .Active = True})
        _Add(New UserWorkflowTaskEntity With {.UserId = user.UserId, .TaskId = verify.TaskId})

        Assert.Equal("Index", dal.GetDocumentCurrentState(9001).TaskName)
        dal.DeletePendingEventLogs(9001)
        ' After the pending rows are deleted, GetDocumentCurrentState still returns an object, but
        ' its TaskName is Nothing.
        Assert.Null(dal.GetDocumentCurrentState(9001).TaskName)
        Assert.Equal(schema.SchemaId, dal.GetERecordingWorkflowSchemaEntityByInstrument(instrument.InstrumentId).SchemaId)
        ' Type filter 2 keeps only schemas that hold a task of that type. The schema with Verify
        ' (type 2) qualifies, while "Group6 Other" has no tasks. Single also requires that no
        ' other schema in the shared store matches.
        Dim schemas = dal.GetSchemasForDropDown(New WorkflowSchemaCriteria With {.WorkflowTaskTypeFilter = CType(2, WorkflowTaskTypes)})
        Assert.Equal("Group6 Schema", schemas.Single().DisplayText)
        ' The option name is written in two casings against the stored "Group6Option". The second
        ' save must replace the first value rather than add a row, so the read gives "no".
        dal.SaveTaskOption(verify.TaskId, "GROUP6OPTION", "yes")
        dal.SaveTaskOption(verify.TaskId, "group6option", "no")
        Assert.Equal("no", dal.GetTaskOptionValue("Group6Option", verify.TaskId))
        Dim tasks = dal.GetWorkflowTasks(New WorkflowTaskCriteria())
        Assert.True(tasks.FindIndex(Function(t) t.TaskId = verify.TaskId) < tasks.FindIndex(Function(t) t.TaskId = index.TaskId))
        Assert.Equal(80, dal.GetAutoIndexConfidences().Single(Function(c) c.FieldKey = "grantor").MinAutoIndexConfidence)
        ' Access comes from UserWorkflowTaskEntity rows: the user is linked to Verify and not to
        ' Index.
        Assert.True(dal.UserHasAccess(verify.TaskId, user.UserId))
        Assert.False(dal.UserHasAccess(index.TaskId, user.UserId))
    End Sub

    <Fact>
    Public Sub IDocMasterCountyHistoryAndAlerts()
        ' The DAL takes no connection string and reads the master store that the shared
        ' constructor created with IDocMasterDBContext().
        Dim dal As New iDocMasterDal()
        Dim county As New DocuProCommon.Entities.iDocMaster.CountyEntity With {
            .Name = "Albany", .State = "WY", .Key = "G6ALBANY", .GisUrl = "", .DatabaseServer = "127.0.0.1", .DatabaseName = "idoc_albany",
            .ImagePath = "\\images\albany", .LicensedForDocumentAlerts = True, .Active = True}
        Using ctx As New IDocMasterDBContext()
            ctx.CountyEntities.Add(county)
            ' Saving here assigns county.Id before the history, purchase and alert rows refer to
            ' it. The second save does the same for the setting key that its field row needs.
            ctx.SaveChanges()
            ' A history row of type 2 for item 31 counts as image history and not as document
            ' history, as the two checks below show.
            ctx.HistoryEntities.Add(New DocuProCommon.Entities.iDocMaster.HistoryEntity With {.CountyId = county.Id, .ItemId = 31, .Type = 2})
            ctx.PurchaseHistoryEntities.Add(New DocuProCommon.Entities.iDocMaster.PurchaseHistoryEntity With {.CountyId = county.Id, .DocId = 41, .ImageId = 51})
            Dim setting As New DocuProCommon.Entities.iDocMaster.UserDocumentAlertSettingEntity With {.UserId = 1, .CountyId = county.Id}
            ctx.UserDocumentAlertSettingEntities.Add(setting)
            ctx.SaveChanges()
            ctx.UserDocumentAlertSettingFieldEntities.Add(New DocuProCommon.Entities.iDocMaster.UserDocumentAlertSettingFieldEntity With {
                .UserDocumentAlertSettingId = setting.UserDocumentAlertSettingId, .DocumentAlertFieldId = 1, .DocumentAlertFieldValue = "SMITH"})
            ctx.SaveChanges()
        End Using

        Assert.True(dal.DoesImageHaveHistory(county.Id, 31))
        Assert.False(dal.DoesDocumentHaveHistory(county.Id, 31))
        Assert.True(dal.DoesDocumentHavePurchaseHistory(county.Id, 41))
        Assert.True(dal.DoesImageHavePurchaseHistory(county.Id, 51))
        Assert.Contains(dal.GetAllDocAlertCounties(), Function(c) c.Key = "G6ALBANY")
        ' Each alert setting comes back paired with its field rows, here the single field saved
        ' under the setting.
        Assert.Contains(dal.GetDocumentAlertSettings(), Function(a) a.AlertSetting.CountyId = county.Id AndAlso a.AlertSettingFields.Single().DocumentAlertFieldValue = "SMITH")
        ' Set and get are keyed on the county key, not the id, and the time round-trips exactly,
        ' hour included.
        dal.SetLastDocAlertDate("G6ALBANY", #2024-04-02 07:00:00#)
        Assert.Equal(#2024-04-02 07:00:00#, dal.GetLastDocAlertDate("G6ALBANY").Value)
    End Sub

    <Fact>
    Public Sub IDocCountyDocumentsImagesIndexAndOptions()
        Dim dal As New iDocCountyDal(CountyConnectionString)
        ' The party is added to the document's own collection. InsertDocument therefore stores
        ' both, and the alert query returns the party with the document.
        Dim document As New DocuProCommon.Entities.iDocCounty.DocumentEntity With {.DocumentNumber = "G6-0001", .Department = "RECORDER", .DocumentProDocumentId = 501}
        document.Parties.Add(New DocuProCommon.Entities.iDocCounty.PartyEntity With {.PartyName = "DOE JANE"})
        dal.InsertDocument(document)
        Assert.Equal("G6-0001", dal.GetDocument(document.DocumentId).DocumentNumber)
        ' A cut-off one day before now takes in the document just inserted.
        Assert.Equal("DOE JANE", dal.GetDocumentsForDocumentAlerts(Now.AddDays(-1)).Single(Function(d) d.DocumentNumber = "G6-0001").Parties.Single().PartyName)

        dal.InsertHistoricalIndexListing(New DocuProCommon.Entities.iDocCounty.HistoricalIndexEntity With {.HistoricalIndexId = 6001, .Name = "Book 1"})
        ' The lookup goes by name with Nothing as second argument and returns the id given on
        ' insert, so the listing keeps that explicit id.
        Assert.Equal(6001, dal.GetHistoricalIndexListingId("Book 1", Nothing))
        dal.InsertHistoricalIndexImage(New DocuProCommon.Entities.iDocCounty.HistoricalIndexImageEntity With {.HistoricalIndexId = 6001, .RelativePath = "hi", .Filename = "p1.tif", .PageNumber = 1})
        ' An image is found by relative path, file name and page number together, which gives the
        ' listing id it was inserted with.
        Assert.Equal(6001, dal.GetHistoricalIndexIdForImage("hi", "p1.tif", 1))

        Using ctx As New iDocCountyDataContext(CountyConnectionString)
            ' An empty option value must make GetLastAlertDate return Nothing rather than fail.
            ctx.OptionEntities.Add(New DocuProCommon.Entities.iDocCounty.OptionEntity With {.OptionKey = "last_document_alert", .OptionValue = ""})
            ctx.SaveChanges()
        End Using
        Assert.Null(dal.GetLastAlertDate())
        ' The date is stored as the text from Date.ToString, and GetLastAlertDate has to turn that
        ' text back into the same date.
        dal.SetOption("last_document_alert", #2024-04-02#.ToString())
        Assert.Equal(#2024-04-02#, dal.GetLastAlertDate().Value)
    End Sub

    <Fact>
    Public Sub IDocExportGathersChangedDocumentsWithTheirDetails()
        ' All three documents are in this exported department and were modified after the sync
        ' time used below. Only the instrument's ExportToiDoc flag separates EX-3 from the other
        ' two.
        Dim department = _Add(New DepartmentEntity With {.DepartmentName = "Export Dept", .ExportToiDoc = True})
        Dim deed = _Add(New InstrumentEntity With {.Name = "Export Deed", .ExportToiDoc = True})
        Dim hidden = _Add(New InstrumentEntity With {.Name = "Export Hidden", .ExportToiDoc = False})
        ' Each tuple pairs a document number with its primary instrument in book B1. ToList runs
        ' the lambda once per tuple; without it, Select would stay lazy and each use of docs would
        ' add the documents again.
        Dim docs = {("EX-1", deed), ("EX-2", deed), ("EX-3", hidden)}.Select(Function(d)
                                                                                 Dim doc = _Add(New DocumentEntity With {.DocumentNumber = d.Item1, .ReturnToSelectionName = "", .DepartmentId = department.DepartmentId, .LastModifiedDateTime = #2024-03-05#})
                                                                                 _Add(New DocumentInstrumentEntity With {.DocumentId = doc.DocumentId, .InstrumentId = d.Item2.InstrumentId, .IsPrimary = True, .Book = "B1"})
                                                                                 Return doc
                                                                             End Function).ToList()
        Dim mineral = _Add(New ClassEntity With {.ClassName = "Export Mineral"})
        _Add(New DocumentClassEntity With {.DocumentId = docs(0).DocumentId, .ClassId = mineral.ClassId})
        _Add(New DocumentClassEntity With {.DocumentId = docs(1).DocumentId, .ClassId = mineral.ClassId})
        _Add(New PartyEntity With {.DocumentId = docs(0).DocumentId, .PartyName = "GRANTOR ONE", .SortOrder = 1})
        _Add(New LegalEntity With {.DocumentId = docs(0).DocumentId, .Lot = "7", .SortOrder = 1})
        _Add(New AssessorNumberEntity With {.DocumentId = docs(0).DocumentId, .AssessorNumber1 = "12-34", .Sort = 1})
        ' Sort 10 is inserted before sort 2, and the export expects "second" before "tenth". So
        ' assessor numbers are ordered by the numeric Sort value, not by insertion order.
        _Add(New AssessorNumberEntity With {.DocumentId = docs(1).DocumentId, .AssessorNumber1 = "tenth", .Sort = 10})
        _Add(New AssessorNumberEntity With {.DocumentId = docs(1).DocumentId, .AssessorNumber1 = "second", .Sort = 2})
        _Add(New HistoricalIndexListingEntity With {.Name = "Export Book", .LastModifiedDateTime = #2024-03-05#})
        ' This charge of -18 is expected to come out as a fee total of 18.
        _Add(New TransactionEntity With {.DocumentId = docs(0).DocumentId, .PaymentType = "Charge", .Amount = -18D})
        Dim imageType = _Add(New ImageTypeEntity With {.Name = "Public", .IsPrivate = False, .ExportToiDoc = True})
        _Add(New ImageEntity With {.DocumentId = docs(0).DocumentId, .ImageTypeId = imageType.ImageTypeId, .Filename = "ex1.tif", .RelativePath = "2024", .PageNumber = 1})
        _Add(New RelatedDocumentEntity With {.DocumentId = docs(0).DocumentId, .RelatedDocumentNumber = "EX-0", .Comments = ""})
        ' The removal is known only from this event log text. GetRemovalsForiDocExport finds it by
        ' the event time and reports the number EX-9 taken from the details.
        _Add(New EventLogEntity With {.Title = "Document Deleted", .Details = "Document EX-9 was deleted", .EventDateTime = #2024-03-06#})
        ' The government lot reaches the export through its township-range-section row, which
        ' supplies the section 3 that the lot check expects.
        Dim trs = _Add(New TownshipRangeSectionEntity With {.Township = "14", .TownshipDirection = "N", .Range = "66", .RangeDirection = "W", .Section = "3"})
        _Add(New GovernmentLotEntity With {.TownshipRangeSectionID = trs.TownshipRangeSectionID, .Lot = "GL 2"})

        Dim dal As New iDocExportDal(ConnectionString)
        Dim criteria As New iDocExportCriteria With {.LastSyncDateTime = #2024-03-01#}
        Dim ids = dal.GetNewAndChangedDocumentIdsForiDocExport(criteria)
        Assert.Contains(docs(0).DocumentId, ids)
        Assert.Contains(docs(1).DocumentId, ids)
        Assert.DoesNotContain(docs(2).DocumentId, ids)

        ' Only the ids of the two exported documents are passed, and the second argument is an
        ' empty string.
        Dim exported = dal.GetDocumentsForiDocSync(New List(Of Integer) From {docs(0).DocumentId, docs(1).DocumentId}, "")
        Dim first = exported.Single(Function(d) d.Number = "EX-1")
        Assert.Equal("Export Deed", first.InstrumentName)
        Assert.Equal("Export Dept", first.Department)
        Assert.Equal("GRANTOR ONE", first.Parties.Single().PartyName)
        Assert.Equal("7", first.Legals.Single().Lot)
        Assert.Equal("12-34", first.Assessors.Single().Number)
        Assert.Equal(18D, first.Fees.Total)
        Assert.Equal("ex1.tif", first.Images.Single().Filename)
        Assert.Equal("EX-0", first.RelatedDocuments.Single().RelatedDocumentNumber)
        ' Both documents carry the class they share.
        Assert.All(exported, Sub(d) Assert.Equal("Export Mineral", d.Classes.Single().Name))

        Assert.Equal({"second", "tenth"}, exported.Single(Function(d) d.Number = "EX-2").Assessors.Select(Function(a) a.Number))
        ' The historical index listing modified after the sync time is enough to give a non-empty
        ' result.
        Assert.NotEmpty(dal.GetNewAndChangeHistoricalIndexIdsForiDocExport(New iDocExportCriteria With {.LastSyncDateTime = #2024-03-01#}))
        Assert.Contains(dal.GetRemovalsForiDocExport(#2024-03-06#).RemovalDocuments, Function(r) r.DocumentNumber = "EX-9")
        Assert.Contains(dal.GetGovernmentLotsForExport(2, False, False, 2).Lots, Function(l) l.Lot = "GL 2" AndAlso l.Section = "3")
        ' The instrument list follows the ExportToiDoc flag: the deed appears and the hidden
        ' instrument does not.
        Assert.Contains(dal.GetInstrumentsForiDocExport().Instruments, Function(i) i.Name = "Export Deed")
        Assert.DoesNotContain(dal.GetInstrumentsForiDocExport().Instruments, Function(i) i.Name = "Export Hidden")
    End Sub

End Class
