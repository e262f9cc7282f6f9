Imports System.Globalization
Imports System.IO
Imports DocuProCommon.Arguments
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSync
Imports Processors
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' UtilitiesProcessor's and iDocExportProcessor's jobs through the processors, on an in-memory store of this
''' class's own, with the stand-in time server (stubs/TimeServer, ports of tests/App.config) and the stand-in
''' FTP server (stubs/FtpServer) on loopback.
''' </summary>
Public Class UtilitiesProcessorTests

    Private Const ConnectionString As String = "Data Source=in-process;IsTransient=false;InstanceId=UtilitiesProcessorTests"
    ''' <summary>The stand-in time servers answer this far ahead of this machine's clock.</summary>
    Private Shared ReadOnly _timeOffset As TimeSpan = TimeSpan.FromDays(100)
    Private Shared ReadOnly _timeServer As TimeServer.TimeServer

    Shared Sub New()
        ' Mono's registry here is empty; it gets the Release value of .NET 4.8 (what Mono implements), which the
        ' workstation inventory reads (the older-framework path it takes without it calls a member Mono lacks).
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "UtilitiesProcessorTests-registry"))
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")
            key.SetValue("Release", 528040)
        End Using
        TestStore.Create(New DocuProDataContext(ConnectionString), New ApexProductsDataContext())
        _timeServer = New TimeServer.TimeServer(18923, 18937) With {.Offset = _timeOffset}
        _timeServer.Start()
    End Sub

    Private Shared Sub _Add(ParamArray rows() As Object)
        TestStore.Add(ConnectionString, rows)
    End Sub

    Private Shared Function _MenuItem(id As Integer, typeId As Integer, text As String, Optional officeState As String = "", Optional moduleKey As String = "",
                                      Optional securityKey As String = "", Optional lookupDisplayText As String = "") As MenuItemEntity
        Return New MenuItemEntity With {.MenuItemID = id, .MenuItemTypeID = typeId, .DisplayText = text, .OfficeState = officeState, .ModuleKey = moduleKey,
                                        .SecurityKey = securityKey, .LookupDisplayText = lookupDisplayText, .LinkURL = ""}
    End Function

    Private Shared Function _Processor() As UtilitiesProcessor
        Return New UtilitiesProcessor(ConnectionString)
    End Function

#Region "UtilitiesProcessor"

    ''' <summary>U1: options are added or updated, read with their defaults (written back), per workstation and user.</summary>
    <Fact>
    Public Sub OptionsAreSetReadAndDefaulted()
        Dim p = _Processor()
        p.SetOption(New OptionCriteria("u1_flag") With {.OptionValue = "yes"})
        p.SetOption(New OptionCriteria("u1_number") With {.OptionValue = "1"})
        p.SetOption(New OptionCriteria("u1_number") With {.OptionValue = "2.5"})
        Assert.True(p.DoesOptionExist(New OptionCriteria("u1_flag")))
        Assert.True(p.GetBooleanOption(New OptionCriteria("u1_flag")))
        Assert.Equal(2.5, p.GetNumericOption("u1_number"))
        Assert.Equal("2.5", p.GetGlobalOption("u1_number"))

        ' A default given for a missing option is returned and stored.
        Assert.True(p.GetBooleanOption(New OptionCriteria("u1_missing_flag") With {.DefaultBooleanValue = True}))
        Assert.Equal("7", p.GetOption(New OptionCriteria("u1_defaulted") With {.DefaultIntegerValue = 7}))
        Assert.Equal("7", p.GetGlobalOption("u1_defaulted"))

        p.SaveDefaultZoom(DefaultZoomTypes.ViewBB, "WS-U1", "75")
        p.SaveDefaultZoom(DefaultZoomTypes.ViewBB, "WS-U1", "80")
        Assert.Equal("80", p.GetDefaultZoom(DefaultZoomTypes.ViewBB, "WS-U1"))
        Assert.True(String.IsNullOrEmpty(p.GetDefaultZoom(DefaultZoomTypes.ViewHI, "WS-U1")))

        p.ResetFormPositions(41, "WS-U1")
        Assert.Equal("50", p.GetOption(New OptionCriteria("instrument_grid_location_y") With {.UserId = 41}))
    End Sub

    ''' <summary>U2: event log rows from arguments and from entities.</summary>
    <Fact>
    Public Sub EventLogRowsAreAdded()
        Dim p = _Processor()
        p.AddEventLog(New EventLogArgs With {.Title = "U2 args", .Details = "from args", .ItemId = 5, .Workstation = "WS-U2"})
        p.AddEventLogEntities(New List(Of EventLogEntity) From {
            New EventLogEntity With {.Title = "U2 entity", .Details = "one", .EventDateTime = Now},
            New EventLogEntity With {.Title = "U2 entity", .Details = "two", .EventDateTime = Now}})
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim row = ctx.EventLogEntities.Single(Function(e) e.Title = "U2 args")
            Assert.Equal("from args", row.Details)
            Assert.Equal(5, row.ItemId)
            Assert.Equal(2, ctx.EventLogEntities.Count(Function(e) e.Title = "U2 entity"))
        End Using
    End Sub

    ''' <summary>U3: a zip code is added, then changed by saving it again; states for selection and by abbreviation.</summary>
    <Fact>
    Public Sub ZipCodesAndStatesAreKept()
        Dim p = _Processor()
        p.SaveZipCode(New ZipCodeEntity With {.Zip = "58102", .City = "Fargo", .State = "ND"})
        Dim zip = p.GetZipCodeEntity("58102")
        Assert.Equal("Fargo", zip.City)
        zip.City = "West Fargo"
        p.SaveZipCode(zip)
        Assert.Equal("West Fargo", p.GetZipCodeEntity("58102").City)

        _Add(New StateEntity With {.Abbreviation = "ND", .Name = "North Dakota"},
             New StateEntity With {.Abbreviation = "MN", .Name = "Minnesota"})
        Dim states = p.GetStatesForSelection(True)
        Assert.Equal({"", "MN", "ND"}, states.Select(Function(s) s.DisplayText))
        Dim named = p.GetStatesForSelection_AbbreviationAndName(False)
        Assert.Equal("Minnesota", named.First().Name)
        Assert.Equal("North Dakota", p.GetStateEntity(New StateCriteria With {.StateAbbreviation = "ND"}).Name)
    End Sub

    ''' <summary>U4: an export profile is copied to another workstation, listed, stamped and deleted.</summary>
    <Fact>
    Public Sub ExportProfilesAreCopiedListedAndDeleted()
        Dim p = _Processor()
        Dim original As New ExportProfileEntity With {.Name = "Deeds", .Workstation = "WS-A", .ClassFilterList = "1,2", .DeptFilterList = "3", .ControlState = "state"}
        _Add(original, New ClassEntity With {.ClassName = "U4 class"})

        Dim copyId = p.CopyExportProfile(New CopyExportProfileArgs With {.ProfileIdToCopy = original.ProfileID, .NewProfileName = "Deeds copy", .WorkstationName = "WS-B"})
        Assert.NotEqual(0, copyId)
        Assert.True(p.DoesExportProfileExistForWorkstation("Deeds copy", "WS-B"))
        Assert.False(p.DoesExportProfileExistForWorkstation("Deeds copy", "WS-A"))
        Dim items = p.GetExportProfileComboBoxItems(New ExportProfileCriteria With {.WorkstationFilter = "WS-B"})
        Assert.Equal(copyId, CInt(items.Single().Value))

        Dim stamp As New Date(2026, 12, 1, 8, 30, 0)
        p.UpdateExportProfileLastExportDateTime(copyId, stamp)
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim copy = ctx.ExportProfileEntities.Single(Function(e) e.ProfileID = copyId)
            Assert.Equal("1,2", copy.ClassFilterList)
            Assert.Equal(stamp, copy.LastExport.Value)
        End Using
        Assert.Contains(p.GetClassComboBoxItems(), Function(i) i.DisplayText = "U4 class")

        p.DeleteExportProfile(copyId)
        Assert.False(p.DoesExportProfileExistForWorkstation("Deeds copy", "WS-B"))
    End Sub

    ''' <summary>U5: migration state, server info and the raw-SQL maintenance jobs (the raw-SQL stand-in) on the store.</summary>
    <Fact>
    Public Sub DatabaseMaintenanceAndMigrationState()
        Dim p = _Processor()
        ' The store's creation wrote EF's one history row.
        Assert.Equal(1, p.GetNumberOfMigrationsRan())
        Assert.InRange(p.GetServerDateAndTime(), Now.AddMinutes(-1), Now.AddMinutes(1))

        ' The server's row is updated, its SQL Server version read from the server when not given. (A first row can't
        ' be added this way: the DAL leaves the required ServerName and ServerIP empty.)
        _Add(New ServerInfoEntity With {.ServerName = "SRV", .ServerIP = "127.0.0.1", .OperatingSystem = "-", .SQLServerName = "-", .SQLServerVersion = "-",
                                        .CPU = "-", .Memory = "-", .FreeDiskSpace = "-", .DocuProServerVersion = "1.0"})
        p.UpdateDocuProServerInfo(New DPServerInfoArgs With {.DocuProServerVersion = "2.0", .SQLServerName = "SQL-U5", .OperatingSystem = "Linux",
                                                             .CPU = "cpu", .Memory = "1 MB", .FreeDiskSpace = "1 GB"})
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim info = ctx.ServerInfoEntities.Single()
            Assert.Equal("2.0", info.DocuProServerVersion)
            Assert.NotEqual("-", info.SQLServerVersion)
        End Using

        ' The migrator (SQL Server's provider name: the store, see tests/App.config): every migration is pending, and the
        ' release notes of each come by its Id, whatever its class name.
        Assert.Equal(113, p.GetPendingMigrationsCount())
        Assert.False(p.DoesDatabaseHaveRecordSyncQueueTables())
        Dim notes = p.GetPendingDBUpdatesList()
        Assert.Contains(notes, Function(u) u.Description = "Adding additional race value for WY counties" AndAlso u.ReleaseVersion = "2017.3 P2")
        Assert.Contains(notes, Function(u) u.Description = "Creating eRecording Catalog")

        p.BackupDatabase("\\server\share", "DocuPro", "2.0")
        p.RebuildDatabaseIndexes()
        p.SetAuditingTriggers()
    End Sub

    ''' <summary>U6: connection strings with integrated security or a SQL login.</summary>
    <Fact>
    Public Sub ConnectionStringsAreBuilt()
        Dim p = _Processor()
        Dim integrated As New SqlClient.SqlConnectionStringBuilder(p.CreateConnectionString("SRV", "DocuPro", True, "sa", "pw"))
        Assert.True(integrated.IntegratedSecurity)
        Assert.Equal("", integrated.UserID)
        Dim login As New SqlClient.SqlConnectionStringBuilder(p.CreateConnectionString("SRV", "DocuPro", False, "sa", "pw"))
        Assert.Equal("SRV", login.DataSource)
        Assert.Equal("DocuPro", login.InitialCatalog)
        Assert.Equal("sa", login.UserID)
        Assert.Equal("pw", login.Password)
    End Sub

    ''' <summary>
    ''' U7: menu items are filtered by office state, licence (no key: refused) and rights, and a looked-up label takes
    ''' the instrument's name.
    ''' </summary>
    <Fact>
    Public Sub MenuItemsFollowStateLicenceAndRights()
        Dim p = _Processor()
        Dim instrument As New InstrumentEntity With {.Name = "PAY ORDER", .Code = "PO"}
        _Add(instrument)
        p.SetOption(New OptionCriteria("office_state") With {.OptionValue = "ND"})
        p.SetOption(New OptionCriteria("pay_order_inst") With {.OptionValue = instrument.InstrumentId.ToString()})
        _Add(_MenuItem(1, 1, "U7 plain"), _MenuItem(2, 1, "U7 other state", officeState:="MN"), _MenuItem(3, 1, "U7 licensed", moduleKey:="AU"),
             _MenuItem(4, 2, "U7 granted", securityKey:="K-U7"), _MenuItem(5, 2, "U7 denied", securityKey:="K-OTHER"),
             _MenuItem(6, 3, "U7 lookup", lookupDisplayText:="Add {pay_order_inst}"),
             New UserRoleEntity With {.UserId = 77, .RoleId = 9},
             New RoleKeyEntity With {.RoleId = 9, .KeyId = "K-U7"})

        ' No licence key is stored, and no override file: the module is refused.
        Assert.Equal(0, p.GetOverrideDaysRemaining())
        Assert.False(p.IsLicensedFor("AU", "SRV", "DocuPro"))

        Dim texts = p.GetAvailableMenuItemsText(77, "SRV", "DocuPro").Select(Function(m) m.DisplayText).Where(Function(t) t.StartsWith("U7") OrElse t.StartsWith("Add")).ToList()
        Assert.Equal({"U7 plain", "U7 granted", "Add Pay Order"}.OrderBy(Function(t) t), texts.OrderBy(Function(t) t))
        Assert.Equal(CType(2, MenuItemTypes), p.GetMenuItemTypeFromDescription("U7 granted"))
    End Sub

    ''' <summary>U8: this workstation's details are recorded (added, then updated) and its name listed.</summary>
    <Fact>
    Public Sub WorkstationDetailsAreRecorded()
        Dim p = _Processor()
        p.UpdateWorkstationDetails("1.0")
        p.UpdateWorkstationDetails("2.0")
        Using ctx As New DocuProDataContext(ConnectionString)
            Dim row = ctx.WorkstationDetailEntities.Single(Function(w) w.WorkstationName = Environment.MachineName)
            Assert.Equal("2.0", row.DocuProVersion)
            Assert.Equal(Environment.UserName, row.WindowsUser)
            Assert.EndsWith("MB", row.Memory)
            Assert.True(row.IsInternetConnected)
            Assert.Equal("> 4.7.2", row.MaxDotNet)
            Assert.False(String.IsNullOrWhiteSpace(row.CPU))
        End Using
        Assert.Contains(Environment.MachineName, p.GetWorkstationNames())
    End Sub

    ''' <summary>U9: a string encrypts and decrypts back; the hash is the MD5 hex of the text.</summary>
    <Fact>
    Public Sub StringsAreEncryptedDecryptedAndHashed()
        Dim p = _Processor()
        Dim encrypted = p.EncryptString("secret text")
        Assert.NotEqual("secret text", encrypted)
        Assert.Equal("secret text", p.DecryptString(encrypted))
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", p.Hash("abc"))
        Assert.Equal(String.Empty, p.Hash(""))
    End Sub

    ''' <summary>U10: name parts of a "Last, First Middle Suffix" name; page ranges, each segment on its own bounds.</summary>
    <Fact>
    Public Sub NamesAndPageRangesAreParsed()
        Dim p = _Processor()
        Const name As String = "Smith, John Q Jr"
        Assert.Equal("Smith", p.GetLastNameFromFullNameString(name, NameFormats.LastNameFirst))
        Assert.Equal("John", p.GetFirstNameFromFullNameString(name, NameFormats.LastNameFirst))
        Assert.Equal("Q", p.GetMiddleNameFromFullNameString(name, NameFormats.LastNameFirst))
        Assert.Equal("Jr", p.GetSuffixFromFullNameString(name, NameFormats.LastNameFirst))

        Assert.Equal({1, 2, 3, 4, 5}, p.InterpretPageRange("3-5,-2", 10))
        Assert.Equal({2, 8, 9, 10}, p.InterpretPageRange("2-3x,8-", 10).Where(Function(i) i <> 3))
        Dim parsed = p.ParsePrintRangeStringIntoPagesToPrint("7,1,3-5,12", 10)
        Assert.Equal({1, 3, 4, 5, 7}, parsed.PagesToPrint)
        Assert.Equal("1, 3-5, 7", parsed.DisplayString)
        Assert.Equal("1-3, 5", p.GetPageRangeDisplayString(New List(Of Integer) From {1, 2, 3, 5}))
    End Sub

    ''' <summary>U11: the network time comes from the (stand-in) RFC 868 time server, in local time.</summary>
    <Fact>
    Public Sub NetworkTimeComesFromTheTimeServer()
        Dim networkTime = _Processor().GetNetworkTime()
        ' The server answers 100 days ahead.
        Dim serverTime = Date.UtcNow.Add(_timeOffset).ToLocalTime()
        Assert.InRange(networkTime, serverTime.AddMinutes(-1), serverTime.AddMinutes(1))
    End Sub

    ''' <summary>U12: the system user and the registrar on a date (term history, else the clerk_name option).</summary>
    <Fact>
    Public Sub SystemUserAndRegistrarAreLookedUp()
        Dim p = _Processor()
        Dim system As New UserEntity With {.UserName = "system-u12", .SystemUser = True}
        _Add(New UserEntity With {.UserName = "clerk-u12", .SystemUser = False}, system,
             New RecorderTermHistoryEntity With {.Name = "Jane Registrar", .TermStart = New Date(2020, 1, 1), .TermEnd = New Date(2023, 12, 31)})
        p.SetOption(New OptionCriteria("clerk_name") With {.OptionValue = "Default Clerk"})
        Assert.Equal(system.UserId, p.GetSystemUserId())
        Assert.Equal("Jane Registrar", p.GetRegistrarOnDate(New Date(2021, 6, 1)))
        Assert.Equal("Default Clerk", p.GetRegistrarOnDate(New Date(2025, 6, 1)))
    End Sub

#End Region

#Region "iDocExportProcessor"

    ''' <summary>
    ''' I1: a run writes the changed document's XML and image with the reference files, zips them, uploads the zip to
    ''' the (stand-in) FTP server (and to an SFTP server) and stores its sync time, created on the first run; a failed upload is reported and
    ''' leaves the stored sync time alone. The run's parameters are checked first.
    ''' </summary>
    <Fact>
    Public Sub ExportRunUploadsTheZipAndKeepsTheSyncTime()
        Dim root = Path.Combine(Path.GetTempPath(), "UtilitiesProcessorTests-idoc")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim resources = Path.Combine(root, "resources")
        Directory.CreateDirectory(Path.Combine(resources, "Images", "2026"))
        File.WriteAllBytes(Path.Combine(resources, "Images", "2026", "I-1_1.tif"), {1, 2, 3})
        _Processor().SetOption(New OptionCriteria("resource_path") With {.OptionValue = resources})

        Dim department As New DepartmentEntity With {.DepartmentName = "I1 Recorder", .ExportToiDoc = True}
        Dim instrument As New InstrumentEntity With {.Name = "I1 DEED", .Code = "I1", .ExportToiDoc = True}
        Dim imageType As New ImageTypeEntity With {.Name = "I1 page", .IsPrivate = False, .ExportToiDoc = True}
        _Add(department, instrument, imageType)
        Dim document As New DocumentEntity With {.DocumentNumber = "I-1", .ReturnToSelectionName = "", .DepartmentId = department.DepartmentId, .LastModifiedDateTime = Now}
        _Add(document)
        _Add(New DocumentInstrumentEntity With {.DocumentId = document.DocumentId, .InstrumentId = instrument.InstrumentId, .IsPrimary = True},
             New ImageEntity With {.DocumentId = document.DocumentId, .RelativePath = "2026", .Filename = "I-1_1.tif", .PageNumber = 1, .ImageTypeId = imageType.ImageTypeId, .LastModified = Now})

        Dim export As New iDocExportProcessor(ConnectionString)
        Assert.Equal(2, export.PerformInitialExportValidation("sometimes", "").Errors.Count)
        Assert.Empty(export.PerformInitialExportValidation("archive", root).Errors)

        Using ftp As New FtpServer.FtpServer("idoc", "secret", Path.Combine(root, "ftp"), 0)
            ftp.Start()
            Dim criteria As New iDocExportCriteria With {
                .BaseExportFolder = Path.Combine(root, "export"), .SubsetToExport = "Deeds", .LocalExport = True, .FilterOption = iDocExportFilterOptions.All,
                .LastSyncDateTime = Now.AddHours(-1), .FTPExport = True, .FTPTransferMode = FTPTransferMode.FTP, .FTPHost = "127.0.0.1:" & ftp.Port,
                .FTPPort = ftp.Port, .RemoteFTPPath = "/incoming", .FTPUsername = "idoc", .FTPPassword = "secret", .FTPRetryCount = 0}
            Dim result = export.DoExport(criteria)

            Assert.Empty(result.Errors)
            Assert.Equal(1, result.ExportedDocumentCount)
            Dim syncTime = Date.ParseExact(result.LastSyncTime, "M/d/yyyy h:mm:ss tt", CultureInfo.CurrentCulture)
            Assert.InRange(syncTime, Now.Add(_timeOffset).AddMinutes(-2), Now.Add(_timeOffset).AddMinutes(2))
            Assert.Equal(result.LastSyncTime, _Processor().GetGlobalOption("last_Deeds_sync"))

            ' Only the archive stays in the export folder, and the server holds it.
            Dim zipName = Path.GetFileName(Directory.GetFiles(criteria.BaseExportFolder).Single())
            Assert.Matches("^DeedsExport_\d{8}_\d{6}\.zip$", zipName)
            Using zip = Ionic.Zip.ZipFile.Read(Path.Combine(root, "ftp", "incoming", zipName))
                Assert.Equal({"I-1.xml", "I-1_1.tif", "gov_lots.xml", "instruments.xml", "removals.xml", "stats.xml"}, zip.EntryFileNames.OrderBy(Function(n) n, StringComparer.Ordinal))
                Using entry As New MemoryStream()
                    zip("I-1.xml").Extract(entry)
                    Assert.Contains("<Number>I-1</Number>", Text.Encoding.UTF8.GetString(entry.ToArray()))
                End Using
            End Using

            ' A refused login: the run reports it and the stored sync time stays.
            _Processor().SetOption(New OptionCriteria("last_Deeds_sync") With {.OptionValue = "before"})
            criteria.FTPPassword = "wrong"
            Assert.NotEmpty(export.DoExport(criteria).Errors)
            Assert.Equal("before", _Processor().GetGlobalOption("last_Deeds_sync"))

            ' The same run over SFTP, to Debian's sshd that .ci/run starts on 127.0.0.1:18922 for the user idocsftp.
            criteria.FTPTransferMode = FTPTransferMode.SFTP
            criteria.FTPHost = "127.0.0.1:18922"
            criteria.RemoteFTPPath = String.Empty
            criteria.FTPUsername = "idocsftp"
            criteria.FTPPassword = "idoc-sftp-test"
            Assert.Empty(export.DoExport(criteria).Errors)
            Dim sftpZip = Path.GetFileName(Directory.GetFiles(criteria.BaseExportFolder).Single())
            Assert.Equal(File.ReadAllBytes(Path.Combine(criteria.BaseExportFolder, sftpZip)), File.ReadAllBytes(Path.Combine("/home/idocsftp", sftpZip)))
        End Using
    End Sub

    ''' <summary>I2: a sync notification is added, then updated by its Id; a customer with one has sync history.</summary>
    <Fact>
    Public Sub SyncNotificationsAreSavedAndFound()
        Dim export As New iDocExportProcessor(ConnectionString)
        Dim notification As New IDocSyncNotificationEntity With {.CustomerId = 9101, .Type = "Sync", .Message = "started", .StartDateTime = Now}
        Dim id = export.SaveIDocSyncNotification(notification)
        Assert.NotEqual(0L, id)
        notification.Message = "finished"
        Assert.Equal(id, export.SaveIDocSyncNotification(notification))
        Using ctx As New ApexProductsDataContext()
            Assert.Equal("finished", ctx.IDocSyncNotificationEntities.Single(Function(n) n.Id = id).Message)
        End Using
        Assert.True(export.DoesCustomerHaveiDocSyncHistory(9101))
        Assert.False(export.DoesCustomerHaveiDocSyncHistory(9102))
    End Sub

    ''' <summary>I3: the clock asks the (stand-in) SNTP server; the run's logs beside the assembly and the debug log.</summary>
    <Fact>
    Public Sub ExportLogsAndClock()
        Dim export As New iDocExportProcessor(ConnectionString)
        Assert.InRange(export.CurrentDateTime, Now.Add(_timeOffset).AddMinutes(-1), Now.Add(_timeOffset).AddMinutes(1))

        _Processor().SetOption(New OptionCriteria("temp_log_filename") With {.OptionValue = "I3CurrentLog.txt"})
        Dim folder = Path.GetDirectoryName(GetType(iDocExportProcessor).Assembly.Location)
        File.WriteAllText(Path.Combine(folder, "I3CurrentLog.txt"), "an earlier run" & Environment.NewLine)
        export.PerformInitialExportLogging()
        Dim current = File.ReadAllLines(Path.Combine(folder, "I3CurrentLog.txt")).Single()
        Assert.EndsWith(": Beginning export", current)
        Assert.InRange(Date.Parse(current.Replace(": Beginning export", "")), Now.Add(_timeOffset).AddMinutes(-1), Now.Add(_timeOffset).AddMinutes(1))
        Assert.Equal(current, File.ReadAllLines(Path.Combine(folder, "SyncLog.txt")).Last())

        export.WriteToDebugLog("I3 debug line", True)
        Assert.Contains("I3 debug line", File.ReadAllText(Path.Combine(folder, "DebugLog.txt")))
        export.WriteEventLog("I3 event", EventLogEntryType.Information, True)
        ' With debug mode on (as an export with DebugMode sets it), a debug log that cannot be written (a folder
        ' stands in its place) is reported, once.
        GetType(iDocExportProcessor).GetField("_debugMode", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(export, True)
        File.Delete(Path.Combine(folder, "DebugLog.txt"))
        Directory.CreateDirectory(Path.Combine(folder, "DebugLog.txt"))
        Try
            export.WriteToDebugLog("I3 unwritable", True)
        Finally
            Directory.Delete(Path.Combine(folder, "DebugLog.txt"))
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' EF's code configuration of the test host (tests/App.config names it): SQL Server's provider name, which
''' UtilitiesProcessor's migrator gives its connection string, opens the in-memory store (the framework's
''' DbProviderFactories keeps its own SqlClient entry whatever App.config says).
''' </summary>
Public Class SqlClientOnEffortConfiguration
    Inherits System.Data.Entity.DbConfiguration

    Public Sub New()
        SetProviderFactory("System.Data.SqlClient", SqlServerOnEffort.SqlServerEffortProviderFactory.Instance)
    End Sub

End Class
