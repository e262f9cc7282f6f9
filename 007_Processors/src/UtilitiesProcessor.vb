Imports System.Data.Entity.Core.Common.CommandTrees.ExpressionBuilder
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports SoldaZa.DAL
Imports System.Security.Cryptography
Imports DocuProCommon.Enums
Imports DocuProCommon.Extensions
Imports DocuProCommon.Keys
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Migrations
Imports DocuProSecUtil
Imports DocuProCommon.Arguments
Imports System
Imports DocuProCommon.Core.Attributes

''' <summary>
''' Sits between callers and three data-access objects (event log, utilities and options), adding
''' logic of its own for options with defaults, export profile copies, menu filtering, page-range
''' parsing, name splitting, Entity Framework migrations and workstation inventory. The DALs are
''' built lazily on first use, from the constructor's connection string or with their own
''' parameterless constructors when none is given. Option reads go through GetOption or
''' GetBooleanOption. GetOption writes a supplied default back through SetOption, so a read can
''' insert a row. Each migration method builds a fresh DbMigrator pointed at _connectionString.
''' Several helpers read the local registry, WMI, screens and files to fill the workstation and
''' licence data.
''' </summary>
Public Class UtilitiesProcessor
    ''' <summary>
    ''' Migration ID looked up among the applied migrations by
    ''' DoesDatabaseHaveRecordSyncQueueTables; it must equal the migration's Id apart from letter
    ''' case.
    ''' </summary>
    Private Const record_sync_queue_migration As String = "201903070004529_2019_2_6_1"
#Region "Local Dal Objects"

    ''' <summary>
    ''' Each DAL sits behind Lazy, so no DAL object is built until a method first reads .Value; a
    ''' processor used only for page ranges or names never builds one.
    ''' </summary>
    Private _eventLogDal As Lazy(Of EventLogDal)
    Private _utilitiesDal As Lazy(Of UtilitiesDal)
    Private _optionsDal As Lazy(Of OptionsDal)

#End Region

#Region "Constants"

    Private ReadOnly _connectionString As String
    ''' <summary>
    ''' EncryptString and DecryptString both pass this same constant to Security, so the two must
    ''' keep sharing one value for strings to round-trip.
    ''' </summary>
    Private Const encryption_key As String = "<encryption-key>"
    ''' <summary>
    ''' Byte count from the last successful Receive in GetNetworkTime; being a field rather than a
    ''' local, it keeps its value between calls.
    ''' </summary>
    Private nSize As Integer

#End Region

#Region "Constructors"

    ''' <summary>
    ''' With no connection string, _connectionString stays Nothing and each lazy loader falls back
    ''' to the DAL's parameterless constructor.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Sub New()
        ' parameterless constructor
        _InitializeDals()
    End Sub

    ''' <summary>
    ''' _connectionString is read only when a Lazy DAL is first used or a migration method runs, so
    ''' this value governs every database call made by the instance.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Sub New(connectionString As String)
        ' constructor with connection string
        _connectionString = connectionString
        _InitializeDals()
    End Sub

#End Region

#Region "Public Methods"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub AddEventLog(eventLogArgs As EventLogArgs)
        ' Goes through the utilities DAL, while AddEventLogEntities below writes through the
        ' separate event log DAL.
        _utilitiesDal.Value.AddEventLog(eventLogArgs)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub AddEventLogEntities(eventLogs As List(Of EventLogEntity))
        _eventLogDal.Value.AddEventLogEntities(eventLogs)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub AddZipCode(zipCodeEntity As ZipCodeEntity)
        _utilitiesDal.Value.AddZipCode(zipCodeEntity)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub UpdateZipCode(zipCodeEntity As ZipCodeEntity)
        _utilitiesDal.Value.UpdateZipCode(zipCodeEntity)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub BackupDatabase(ByVal uncInstallPath As String, ByVal databaseName As String, ByVal docuproVersion As String)
        _utilitiesDal.Value.BackupDatabase(uncInstallPath, databaseName, docuproVersion)
    End Sub

    Public Function CopyExportProfile(ByVal copyExportProfileArgs As CopyExportProfileArgs) As Integer
        ' Loads the source profile by ID; when it is not found nothing is saved and the ProfileID
        ' of a blank, unsaved entity is returned.
        Dim originalProfile As ExportProfileEntity = _utilitiesDal.Value.GetEpxortProfile(copyExportProfileArgs.ProfileIdToCopy)
        Dim exportProfile As New ExportProfileEntity
        If originalProfile IsNot Nothing Then
            ' Name and Workstation come from the arguments, while the filters, control state and
            ' LastExport are copied from the source, so the copy starts with the original's
            ' last-export time.
            exportProfile.Name = copyExportProfileArgs.NewProfileName
            exportProfile.ClassFilterList = originalProfile.ClassFilterList
            exportProfile.ControlState = originalProfile.ControlState
            exportProfile.Workstation = copyExportProfileArgs.WorkstationName
            exportProfile.DeptFilterList = originalProfile.DeptFilterList
            exportProfile.LastExport = originalProfile.LastExport

            _utilitiesDal.Value.AddExportProfile(exportProfile)
        End If

        ' The ID is read after AddExportProfile, so the value returned depends on what that call
        ' sets on the entity passed to it.
        Return exportProfile.ProfileID
    End Function

    Public Function DecryptString(ByVal encryptedString As String) As String
        Dim security As Security = New Security()
        Dim value As String = String.Empty

        ' Null, empty or whitespace input returns String.Empty without calling Security.
        If Not String.IsNullOrWhiteSpace(encryptedString) Then
            Dim decryptedString = security.Decrypt(encryptedString, encryption_key)

            ' Control characters are dropped one by one, so a decrypted "ab" followed by CR LF
            ' comes back as "ab".
            For Each c As Char In decryptedString
                If Not Char.IsControl(c) Then
                    value += c 'Cast the char value to a string and append
                End If
            Next
        End If

        Return value
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub DeleteExportProfile(profileId As Integer)
        _utilitiesDal.Value.DeleteExportProfile(profileId)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Function DoesDatabaseHaveRecordSyncQueueTables() As Boolean
        ' The migrations Configuration is pointed at _connectionString with the SqlClient
        ' provider, so the check reads that database's migration history.
        Dim config = New Configuration()
        Dim databaseInfo = New DbConnectionInfo(_connectionString, "System.Data.SqlClient")

        config.TargetDatabase = databaseInfo

        Dim dbMigrator = New DbMigrator(config)

        ' GetDatabaseMigrations lists only IDs already applied to the target database, so this
        ' returns False until the migration has actually run.
        Dim migrations = dbMigrator.GetDatabaseMigrations()

        Return migrations.Any(Function(item) item.Equals(record_sync_queue_migration, StringComparison.OrdinalIgnoreCase))
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function DoesExportProfileExistForWorkstation(profileName As String, workstationName As String) As Boolean
        Return _utilitiesDal.Value.DoesExportProfileExistForWorkstation(profileName, workstationName)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function DoesOptionExist(criteria As OptionCriteria) As Boolean
        Return _optionsDal.Value.DoesOptionExist(criteria)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetClassComboBoxItems() As List(Of StandardComboBoxItem)
        Return _utilitiesDal.Value.GetClassComboBoxItems
    End Function

    Public Function GetDefaultZoom(zoomType As DefaultZoomTypes, workstation As String) As String
        Dim defaultZoom As String = String.Empty

        ' Only the three zoom types below map to option keys, each scoped by workstation and
        ' matching the keys SaveDefaultZoom writes; any other type returns String.Empty.
        Select Case zoomType
            Case DefaultZoomTypes.View
                defaultZoom = GetOption(New OptionCriteria("default_zoom") With {.WorkstationName = workstation})
            Case DefaultZoomTypes.ViewBB
                defaultZoom = GetOption(New OptionCriteria("default_zoom_bv") With {.WorkstationName = workstation})
            Case DefaultZoomTypes.ViewHI
                defaultZoom = GetOption(New OptionCriteria("default_zoom_hi") With {.WorkstationName = workstation})
        End Select

        Return defaultZoom
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetExportProfileComboBoxItems(criteria As ExportProfileCriteria) As List(Of StandardComboBoxItem)
        Return _utilitiesDal.Value.GetExportProfileComboBoxItems(criteria)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Function GetGlobalOption(optionKey As String) As String
        ' Only OptionKey is set, so no workstation or user is given to the lookup.
        Dim criteria As OptionCriteria = New OptionCriteria()
        criteria.OptionKey = optionKey
        Return GetOption(criteria)
    End Function

    Public Function GetFirstNameFromFullNameString(fullName As String, nameFormat As NameFormats) As String
        Dim firstName As String = String.Empty

        If fullName IsNot Nothing Then
            ' Splits on single spaces after trimming the ends, so "Smith, John A Jr" gives
            ' "Smith,", "John", "A", "Jr" and the first name is "John"; a double space creates an
            ' empty part, so "Smith,  John" returns "".
            Dim nameParts() As String = fullName.Trim().Split(" "c)

            ' Only LastNameFirst is parsed; any other format returns String.Empty.
            If nameFormat = NameFormats.LastNameFirst Then
                'Last, First M suffix
                If nameParts.Length > 1 Then
                    firstName = nameParts(1).TrimEnd(","c).Trim()
                End If
            End If
        End If

        Return firstName
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetMenuItemTypeFromDescription(shortcutText As String) As MenuItemTypes
        Return _utilitiesDal.Value.GetMenuItemTypeFromDescription(shortcutText)
    End Function

    Public Function GetMiddleNameFromFullNameString(fullName As String, nameFormat As NameFormats) As String
        Dim middleName As String = String.Empty

        If fullName IsNot Nothing Then
            Dim nameParts() As String = fullName.Trim().Split(" "c)

            If nameFormat = NameFormats.LastNameFirst Then
                'Last, First M suffix
                If nameParts.Length > 2 Then
                    middleName = nameParts(2).TrimEnd(","c).Trim()
                End If
            End If
        End If

        Return middleName
    End Function

    Public Function GetLastNameFromFullNameString(fullName As String, nameFormat As NameFormats) As String
        Dim lastName As String = String.Empty

        If fullName IsNot Nothing Then
            Dim nameParts() As String = fullName.Trim().Split(" "c)

            If nameFormat = NameFormats.LastNameFirst Then
                'Last, First M suffix
                If nameParts.Length > 0 Then
                    ' Part 0 with its trailing comma removed, so "Smith, John" gives "Smith"; a
                    ' blank input still splits into one empty part and returns "".
                    lastName = nameParts(0).TrimEnd(","c).Trim()
                End If
            End If
        End If

        Return lastName
    End Function

    ''' <summary>
    ''' Sequential layout of eight 16-bit fields matching the Win32 SYSTEMTIME structure, so it can
    ''' be passed by reference to the kernel32 calls below.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SYSTEMTIME
        Dim wYear As UShort
        Dim wMonth As UShort
        Dim wDayOfWeek As UShort
        Dim wDay As UShort
        Dim wHour As UShort
        Dim wMinute As UShort
        Dim wSecond As UShort
        Dim wMilliseconds As UShort
    End Structure

    ''' <summary>
    ''' Win32 GetSystemTime fills the structure with the current time in UTC.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetSystemTime")>
    Private Shared Sub GetSystemTime(ByRef lpSystemTime As SYSTEMTIME)
    End Sub

    ''' <summary>
    ''' Win32 SetSystemTime takes UTC fields, returns nonzero on success and needs the process to
    ''' hold the privilege to change the system clock.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="SetSystemTime")>
    Private Shared Function SetSystemTime(ByRef lpSystemTime As SYSTEMTIME) As UInteger
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableDueToOperatingSystemLimitations)>
    Public Function GetNetworkTime() As DateTime
        ' Table of host and IP pairs; only column 1 is read, because IPAddress.Parse below needs a
        ' literal address rather than a host name.
        Dim NTPServer(13, 1) As String
        Dim ServerSelector As Integer()
        ' Gives the order in which rows are tried: attempt 0 uses row 1, attempt 1 uses row 2, and
        ' so on, for at most 13 attempts.
        ServerSelector = {1, 2, 4, 8, 9, 6, 11, 5, 10, 0, 3, 7, 12}
        NTPServer(0, 0) = "time.windows.com"
        NTPServer(0, 1) = "129.6.15.28"
        NTPServer(1, 0) = "time-b.nist.gov"
        NTPServer(1, 1) = "129.6.15.29"
        NTPServer(2, 0) = "time-a.timefreq.bldrdoc.gov"
        NTPServer(2, 1) = "132.163.4.101"
        NTPServer(3, 0) = "time-b.timefreq.bldrdoc.gov"
        NTPServer(3, 1) = "132.163.4.102"
        NTPServer(4, 0) = "time-c.timefreq.bldrdoc.gov"
        NTPServer(4, 1) = "132.163.4.103"
        NTPServer(5, 0) = "utcnist.colorado.edu"
        NTPServer(5, 1) = "128.138.140.44"
        NTPServer(6, 0) = "time.nist.gov"
        NTPServer(6, 1) = "192.43.244.18"
        NTPServer(7, 0) = "time-nw.nist.gov"
        NTPServer(7, 1) = "131.107.1.10"
        NTPServer(8, 0) = "nist1.symmetricom.com"
        NTPServer(8, 1) = "69.25.96.13"
        NTPServer(9, 0) = "nist1-dc.glassey.com"
        NTPServer(9, 1) = "216.200.93.8"
        NTPServer(10, 0) = "nist1-ny.glassey.com"
        NTPServer(10, 1) = "208.184.49.9"
        NTPServer(11, 0) = "nist1-sj.glassey.com"
        NTPServer(11, 1) = "207.126.98.204"
        NTPServer(12, 0) = "nist1.aol-ca.truetime.com"
        NTPServer(12, 1) = "207.200.81.113"
        NTPServer(13, 0) = "nist1.aol-va.truetime.com"
        NTPServer(13, 1) = "64.236.96.53"

        ' Stays DateTime.MinValue when no server answers with exactly 4 bytes, and is then
        ' returned through ToLocalTime.
        Dim holdTime As DateTime = DateTime.MinValue
        Dim socketdescryptor As Socket
        Dim readData(1023) As Byte
        Dim ipendpoint As IPEndPoint
        Dim servername As String
        readData.Initialize()
        Dim CurrenTimeServer As Integer = 0

        Do

            ' A NetworkTimeServer app setting, when present, replaces the table on every attempt,
            ' so a failing configured server is retried up to 13 times; NetworkTimePort defaults
            ' to "37" and must parse as an integer.
            servername = If(System.Configuration.ConfigurationManager.AppSettings("NetworkTimeServer"), NTPServer(ServerSelector(CurrenTimeServer), 1))
            ' Try to read data from the time servers
            ipendpoint = New IPEndPoint(Net.IPAddress.Parse(servername), CInt(If(System.Configuration.ConfigurationManager.AppSettings("NetworkTimePort"), "37")))
            ' A TCP stream socket: the server is expected to send its answer on connect without
            ' any request, and the first Receive is taken as the whole answer.
            socketdescryptor = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.IP)
            Dim datagot As Boolean = True

            Try
                socketdescryptor.Connect(ipendpoint)
                nSize = socketdescryptor.Receive(readData)
                socketdescryptor.Close()
            Catch ex As Exception
                ' Any connect or receive exception marks the attempt as failed and moves on to the
                ' next server.
                datagot = False
            End Try
            If datagot = True Then
                Exit Do
            End If
            ' Stops after attempt 12, the last index into ServerSelector, whether or not anything
            ' was received.
            If CurrenTimeServer = 12 Then
                Exit Do
            End If
            CurrenTimeServer += 1
        Loop

        ' Exactly four bytes are expected; a longer or shorter reply leaves holdTime at MinValue.
        If nSize = 4 Then ' we got some data

            Try ' Translate time data to DateTime
                Dim long1970 As UInt32
                ' The four bytes are big-endian seconds counted from 1900-01-01;
                ' NetworkToHostOrder puts them in host order, and reparsing the hex text reads
                ' them as unsigned, e.g. bytes E0 00 00 00 give Int32 -536870912, hex "E0000000",
                ' then 3758096384 seconds.
                Dim tint As Integer = BitConverter.ToInt32(readData, 0)
                tint = Net.IPAddress.NetworkToHostOrder(tint)
                long1970 = Convert.ToUInt64(tint.ToString("X"), 16)
                holdTime = DateTime.Parse("1900-01-01 00:00:00")
                holdTime = holdTime.AddSeconds(long1970 - 8)
                ' Tagging the value as UTC lets ToLocalTime below shift it into the machine's time
                ' zone.
                holdTime = DateTime.SpecifyKind(holdTime, DateTimeKind.Utc)
            Catch ex As Exception
                GetNetworkTime()
            End Try
        End If
        Return holdTime.ToLocalTime
    End Function

    Public Function GetSuffixFromFullNameString(fullName As String, nameFormat As NameFormats) As String
        Dim suffix As String = String.Empty

        If fullName IsNot Nothing Then
            Dim nameParts() As String = fullName.Trim().Split(" "c)

            If nameFormat = NameFormats.LastNameFirst Then
                'Last, First M suffix
                If nameParts.Length > 3 Then
                    suffix = nameParts(3).TrimEnd(","c).Trim()
                End If
            End If
        End If

        Return suffix
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Function EncryptString(ByVal stringToEncrypt As String) As String
        Dim security As Security = New Security()
        ' Unlike DecryptString, there is no blank check here; the input goes straight to Security
        ' with the shared key.
        Return security.Encrypt(stringToEncrypt, encryption_key)
    End Function

    Public Function GetAvailableMenuItemsText(userID As Integer, serverName As String, databaseName As String) As List(Of MenuItemShortcut)
        ' All menu items are loaded once and office_state is read once; each item then passes up
        ' to three filters in order: office state, licence, then user permission.
        Dim menuItemEntities As List(Of MenuItemEntity) = _utilitiesDal.Value.GetMenuItemEntities()
        Dim availableMenuItems As New List(Of MenuItemShortcut)
        Dim userDal = New UserDal(_connectionString)
        Dim officeState As String = _optionsDal.Value.GetOptionValue(New OptionCriteria("office_state"))
        Dim addMenuItem As Boolean = True

        For Each menuItem As MenuItemEntity In menuItemEntities
            addMenuItem = True

            'office state
            If Not String.IsNullOrWhiteSpace(menuItem.OfficeState) Then
                ' Items with no OfficeState show everywhere; otherwise the office's state must
                ' match, ignoring case.
                If Not officeState.Equals(menuItem.OfficeState, StringComparison.OrdinalIgnoreCase) Then
                    addMenuItem = False
                End If
            End If

            If addMenuItem Then
                'licensing
                If Not String.IsNullOrWhiteSpace(menuItem.ModuleKey) AndAlso menuItem.ModuleKey.Length = 2 Then
                    ' Only a ModuleKey of exactly two characters triggers a licence check; a blank
                    ' key or one of another length leaves the item allowed.
                    addMenuItem = IsLicensedFor(menuItem.ModuleKey, serverName, databaseName)
                End If

                'add to list
                If addMenuItem Then
                    Dim displayText As String = menuItem.DisplayText

                    If Not String.IsNullOrWhiteSpace(menuItem.LookupDisplayText) Then
                        ' LookupDisplayText is a template filled from options; when it resolves to
                        ' blank, because a referenced option is unset, the plain DisplayText is
                        ' kept.
                        displayText = _GetMenuItemDisplayText(menuItem.LookupDisplayText)

                        If String.IsNullOrWhiteSpace(displayText) Then
                            displayText = menuItem.DisplayText
                        End If
                    End If

                    ' Items with no SecurityKey are added without a permission check; otherwise
                    ' UserDal.IsUserAuthorized decides for this user and key.
                    If String.IsNullOrWhiteSpace(menuItem.SecurityKey) Then
                        availableMenuItems.Add(New MenuItemShortcut() With {
                            .DisplayText = displayText,
                            .MenuItemID = CType(menuItem.MenuItemID, MenuItems),
                            .MenuItemTypeID = CType(menuItem.MenuItemTypeID, MenuItemTypes),
                            .SecurityKey = menuItem.SecurityKey
                        })
                    Else
                        'permission
                        addMenuItem = userDal.IsUserAuthorized(userID, menuItem.SecurityKey)

                        If addMenuItem Then
                            availableMenuItems.Add(New MenuItemShortcut() With {
                                .DisplayText = displayText,
                                .MenuItemID = CType(menuItem.MenuItemID, MenuItems),
                                .MenuItemTypeID = CType(menuItem.MenuItemTypeID, MenuItemTypes),
                                .SecurityKey = menuItem.SecurityKey
                            })
                        End If
                    End If
                End If
            End If
        Next

        Return availableMenuItems
    End Function

    Public Function GetBooleanOption(criteria As OptionCriteria) As Boolean
        Dim option_value As String = _optionsDal.Value.GetOptionValue(criteria)
        Dim value_to_return As Boolean

        ' A blank stored value uses DefaultBooleanValue only when one is supplied; otherwise only
        ' "yes" or "true", in any case, count as True, so "1" or "Y" read as False.
        If String.IsNullOrWhiteSpace(option_value) AndAlso criteria.DefaultBooleanValue.HasValue Then
            value_to_return = criteria.DefaultBooleanValue.Value
        Else
            value_to_return = String.Equals(option_value, "yes", StringComparison.OrdinalIgnoreCase) OrElse option_value. _
            Equals("true", StringComparison.OrdinalIgnoreCase)
        End If

        Return value_to_return
    End Function

    Public Function GetOption(criteria As OptionCriteria) As String
        Dim option_value As String = _optionsDal.Value.GetOptionValue(criteria)

        ' A blank stored value is replaced by DefaultStringValue first, else by
        ' DefaultIntegerValue, and that default is written back through SetOption so later reads
        ' find it stored; with neither default the blank or Nothing value is returned as is.
        If String.IsNullOrWhiteSpace(option_value) AndAlso Not String.IsNullOrWhiteSpace(criteria.DefaultStringValue) Then
            option_value = criteria.DefaultStringValue
            criteria.OptionValue = option_value
            SetOption(criteria)
        ElseIf String.IsNullOrWhiteSpace(option_value) AndAlso criteria.DefaultIntegerValue.HasValue Then
            ' The integer default is converted to its string form here, e.g. 100 becomes "100".
            option_value = criteria.DefaultIntegerValue.Value
            criteria.OptionValue = option_value
            SetOption(criteria)
        End If

        Return option_value
    End Function

    Public Function GetOverrideDaysRemaining() As Integer
        Dim security As New Security()
        Dim daysspan As Integer = 0
        ' The override file sits in the current user's Documents folder, so it applies per Windows
        ' user.
        Dim path As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) + "\CSAKey.dpl"
        If (System.IO.File.Exists(path) = True) Then
            Dim configFile As New StreamReader(path)
            Dim encoded_data As String = configFile.ReadToEnd()
            configFile.Close()
            configFile.Dispose()

            If (encoded_data.Length > 0) Then
                ' The file text is decrypted with a separate key and must yield text IsDate
                ' accepts; anything else leaves the result at 0.
                encoded_data = security.Decrypt(encoded_data, "<override-key>")

                If (IsDate(encoded_data)) Then
                    Dim expDate As Date = DateValue(encoded_data)
                    ' Whole days from today to the stored date, e.g. a date 10 days ahead returns
                    ' 10; past dates give negatives, which are clamped to 0 below.
                    daysspan = DateDiff(DateInterval.Day, Today, expDate)
                End If
            End If
        End If

        If (daysspan < 0) Then daysspan = 0

        Return daysspan
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TimeLimitations)>
    Public Function GetPendingDBUpdatesList() As List(Of DBUpdate)
        Dim config As New Configuration()
        Dim dbVersions As New List(Of DBUpdate)

        Dim databaseInfo As DbConnectionInfo = New DbConnectionInfo(_connectionString, "System.Data.SqlClient")

        config.TargetDatabase = databaseInfo

        Dim dbMigrator As New DbMigrator(config)
        ' Pending IDs are the migrations defined in code that are missing from the target
        ' database's history.
        Dim migrations As IEnumerable(Of String) = dbMigrator.GetPendingMigrations()

        For Each m In migrations
            ' The SoldaZa assembly is located by partial name, and all its types are scanned again
            ' for every pending ID.
            Dim asm = System.Reflection.Assembly.LoadWithPartialName("SoldaZa")
            ' A type matches when it is concrete, implements IMigrationMetadata and its Id equals
            ' the pending ID; each candidate is instantiated just to read Id, so its constructor
            ' runs during the scan.
            Dim migrationType = asm.GetTypes().FirstOrDefault(Function(t) GetType(Migrations.Infrastructure.IMigrationMetadata).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso CType(Activator.CreateInstance(t), Migrations.Infrastructure.IMigrationMetadata).Id = m)

            If migrationType IsNot Nothing Then
                Dim migrationInstance As Object = Activator.CreateInstance(migrationType)

                ' UpdateDescriptions is found by name through reflection, so only migrations that
                ' declare that property contribute entries, and its value is added as a sequence
                ' of DBUpdate.
                Dim prop = migrationInstance.GetType().GetProperty("UpdateDescriptions")

                If prop IsNot Nothing Then
                    dbVersions.AddRange(prop.GetValue(migrationInstance, Nothing))
                End If
            End If
        Next

        Return dbVersions
    End Function

    ''' <summary>
    '''     Description:
    ''' This function allows for dynamic retrieval of the number of pending database migrations.
    ''' 
    ''' Input:
    ''' None.
    ''' 
    ''' Output:
    ''' Returns an integer value which represents the number of pending migrations.
    ''' 
    ''' Calls:
    ''' None.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TimeLimitations)>
    Public Function GetPendingMigrationsCount() As Integer
        Dim config As New Configuration()

        Dim databaseInfo As DbConnectionInfo = New DbConnectionInfo(_connectionString, "System.Data.SqlClient")

        config.TargetDatabase = databaseInfo

        Dim dbMigrator As New DbMigrator(config)
        ' Same migrator setup as GetPendingDBUpdatesList, but this only counts the pending IDs
        ' without loading any migration types.
        Dim migrations As IEnumerable(Of String) = dbMigrator.GetPendingMigrations()

        Return migrations.Count()
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetNumberOfMigrationsRan() As Integer
        Return _utilitiesDal.Value.GetNumberOfMigrationsRan
    End Function

    Public Function GetNumericOption(optionKey As String) As Double
        Dim numericsvalue As Double
        Dim criteria As New OptionCriteria With {
            .OptionKey = optionKey
        }
        Dim option_value As String = _optionsDal.Value.GetOptionValue(criteria)

        ' Non-numeric, blank or missing values leave the result at 0; unlike GetOption, no default
        ' is read or stored.
        If IsNumeric(option_value) Then
            numericsvalue = CDbl(option_value)
        End If

        Return numericsvalue
    End Function

    Public Function GetPageRangeDisplayString(ByVal pages As List(Of Integer)) As String
        Dim pageNamesToReturn As String = String.Empty
        ' Starting at -1 makes the first page open a new entry whenever it is 1 or more.
        Dim previousPageNumber As Integer = -1
        Dim skipNumberEncountered As Boolean

        For Each pageNumber As Integer In pages
            ' A page one above the previous extends the current run, and the run's end is written
            ' only when it breaks or the list ends; e.g. 1, 2, 3, 5 builds ", 1" then "-3, 5" and
            ' returns "1-3, 5".
            If pageNumber = previousPageNumber + 1 Then
                skipNumberEncountered = True
            Else
                If skipNumberEncountered Then
                    pageNamesToReturn &= "-" & previousPageNumber
                    skipNumberEncountered = False
                    pageNamesToReturn &= ", " & pageNumber
                Else
                    pageNamesToReturn &= ", " & pageNumber
                End If
            End If

            previousPageNumber = pageNumber
        Next

        If skipNumberEncountered Then
            pageNamesToReturn &= "-" & previousPageNumber
        End If

        ' Strips the ", " placed before the first entry; an empty list returns String.Empty. The
        ' input is expected sorted and unique, as InterpretPageRange returns it.
        If pageNamesToReturn IsNot Nothing AndAlso pageNamesToReturn.StartsWith(", ") Then
            pageNamesToReturn = pageNamesToReturn.Substring(2)
        End If

        Return pageNamesToReturn
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetServerDateAndTime() As DateTime
        Return _utilitiesDal.Value.GetServerDateAndTime()
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetStateEntity(stateCriteria As StateCriteria) As StateEntity
        Return _utilitiesDal.Value.GetStateEntity(stateCriteria)
    End Function

    Public Function GetStatesForSelection(includeBlankEntry As Boolean) As List(Of StandardComboBoxItem)
        Dim states As List(Of StandardComboBoxItem) = _utilitiesDal.Value.GetStatesForSelection()

        If includeBlankEntry Then
            states.Insert(0, New StandardComboBoxItem(0, String.Empty))
        End If

        Return states
    End Function

    Public Function GetStatesForSelection_AbbreviationAndName(includeBlankEntry As Boolean) As List(Of StateDropDownItem)
        Dim states As List(Of StateDropDownItem) = _utilitiesDal.Value.GetStatesForSelection_AbbreviationAndName()

        If includeBlankEntry Then
            states.Insert(0, New StateDropDownItem() With {.StateId = 0, .Abbreviation = String.Empty, .Name = String.Empty})
        End If

        Return states
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetSystemUserId() As Integer
        Return _utilitiesDal.Value.GetSystemUserId()
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetZipCodeEntity(zipCode As String) As ZipCodeEntity
        Return _utilitiesDal.Value.GetZipCodeEntity(zipCode)
    End Function

    Public Function Hash(textToEncrypt As String) As String
        If Not String.IsNullOrEmpty(textToEncrypt) Then
            Dim sb As StringBuilder = New StringBuilder()
            Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
            ' Encoding.Default is the system's ANSI code page, so the bytes hashed depend on the
            ' machine's code page; the 16-byte MD5 digest becomes 32 lowercase hex characters.
            Dim bytePasswordToHash As Byte() = md5.ComputeHash(Encoding.Default.GetBytes(textToEncrypt))

            For Each b As Byte In bytePasswordToHash
                sb.Append(b.ToString("x2"))
            Next

            Return sb.ToString()
        End If

        ' Null or empty input returns String.Empty rather than the digest of an empty string.
        Return String.Empty
    End Function

    Public Function InterpretPageRange(printRange As String, maxPages As Integer) As List(Of Integer)
        Dim pagesList As New List(Of Integer)
        Dim pageNumber As Integer
        Dim fromRange As String = String.Empty
        Dim toRange As String = String.Empty
        Dim dashIndex As Integer
        ' printRange must not be Nothing; it is split on commas, and each segment is either a
        ' single page or a dash range.
        Dim rangeListSplit() As String = printRange.Split(CChar(","))

        For Each rangeSegment As String In rangeListSplit
            If rangeSegment.Contains("-") Then
                fromRange = String.Empty
                ' An open end defaults to maxPages, so "9-" with 10 pages means 9 to 10, and "-3"
                ' means 1 to 3 because an empty start is raised to 1 below.
                toRange = CStr(maxPages)
                dashIndex = rangeSegment.IndexOf("-", StringComparison.Ordinal)

                If dashIndex > 0 Then
                    fromRange = rangeSegment.Substring(0, dashIndex)
                End If

                If dashIndex < rangeSegment.Length - 1 Then
                    toRange = rangeSegment.Substring(dashIndex + 1)
                End If

                'verify values
                If Val(fromRange) < 1 Then
                    fromRange = 1
                End If

                If Val(toRange) > maxPages Then
                    toRange = CStr(maxPages)
                End If

                'add pages
                If Val(fromRange) <= Val(toRange) Then
                    For i As Integer = CInt(Val(fromRange)) To CInt(Val(toRange))
                        If Not pagesList.Contains(i) Then
                            pagesList.Add(i)
                        End If
                    Next
                End If
            Else
                ' Single pages are not capped at maxPages, so "12" with 10 pages is kept until
                ' ParsePrintRangeStringIntoPagesToPrint drops it; zero and non-numeric segments
                ' are ignored.
                pageNumber = CInt(Val(rangeSegment))

                If pageNumber > 0 AndAlso Not pagesList.Contains(pageNumber) Then
                    pagesList.Add(pageNumber)
                End If
            End If
        Next

        ' Sorting makes "7,2-3" return 2, 3, 7 whatever the input order.
        pagesList.Sort()

        Return pagesList
    End Function

    Public Function IsLicensedFor(moduleKey As String, server As String, database As String) As Boolean
        Dim isLicensed As Boolean = False

        ' Override days from the local CSAKey file are passed to the DAL with the module, server
        ' and database; the module is licensed only when the DAL returns more than 0 days.
        Dim overrideLicenseDaysRemaining As Integer = GetOverrideDaysRemaining()

        If _utilitiesDal.Value.GetLicenseDaysRemaining(moduleKey, overrideLicenseDaysRemaining, server, database) > 0 Then
            isLicensed = True
        End If

        Return isLicensed
    End Function

    Public Function ParsePrintRangeStringIntoPagesToPrint(ByVal printRange As String, ByVal maxPages As Integer) As ParsePrintRangeResults
        Dim parseResults As New ParsePrintRangeResults
        ' Pages arrive sorted and unique, with ranges capped at maxPages but lone numbers possibly
        ' above it.
        Dim userSpecifiedPageRanges As List(Of Integer) = InterpretPageRange(printRange, maxPages)
        Dim pageRangeString As String = String.Empty
        Dim pageNumberToDetermineIfBeginningOfSkipSequence As Integer = -1
        parseResults.PagesToPrint = New List(Of Integer)
        Dim skipSequence As Boolean

        ' A single requested page beyond maxPages yields an empty DisplayString and an empty
        ' PagesToPrint.
        If userSpecifiedPageRanges.Count = 1 AndAlso userSpecifiedPageRanges(0) > maxPages Then
            'this page selection is invalid.
            parseResults.DisplayString = String.Empty
        Else
            For Each pageNumberBeingProcessed As Integer In userSpecifiedPageRanges
                ' Other pages beyond maxPages are skipped, so they never reach PagesToPrint or the
                ' display string.
                If pageNumberBeingProcessed > maxPages Then
                    Continue For
                End If

                ' Same run-collapsing as GetPageRangeDisplayString; e.g. "1,3-5,12" with 10 pages
                ' gives pages 1, 3, 4, 5 and, after trimming, DisplayString "1, 3-5".
                If pageNumberBeingProcessed = pageNumberToDetermineIfBeginningOfSkipSequence + 1 Then
                    skipSequence = True
                Else
                    If skipSequence Then
                        pageRangeString = pageRangeString & "-" & pageNumberToDetermineIfBeginningOfSkipSequence
                        skipSequence = False
                        pageRangeString = pageRangeString & ", " & pageNumberBeingProcessed
                    Else
                        pageRangeString = pageRangeString & ", " & pageNumberBeingProcessed
                    End If
                End If

                parseResults.PagesToPrint.Add(pageNumberBeingProcessed)
                pageNumberToDetermineIfBeginningOfSkipSequence = pageNumberBeingProcessed
            Next

            'handles pages parameter to get the last page/range in the array
            If skipSequence Then
                pageRangeString = pageRangeString & "-" & If(pageNumberToDetermineIfBeginningOfSkipSequence <= maxPages, pageNumberToDetermineIfBeginningOfSkipSequence, maxPages)
            End If

            If pageRangeString IsNot Nothing AndAlso pageRangeString.StartsWith(", ") Then
                ' TrimStart removes only the comma; the space it leaves is removed by the Trim
                ' below.
                pageRangeString = pageRangeString.TrimStart(",")
            End If

            parseResults.DisplayString = pageRangeString.TrimStart(String.Empty).Trim
            '1,3-5,7,9-12

        End If

        Return parseResults
    End Function


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Sub PerformDatabaseMigrations()
        Dim config As New Configuration()
        Dim databaseInfo As DbConnectionInfo = New DbConnectionInfo(_connectionString, "System.Data.SqlClient")

        config.TargetDatabase = databaseInfo
        Dim dbMigrator = New DbMigrator(config)
        ' Update with no target applies every pending migration to the database named in
        ' _connectionString.
        dbMigrator.Update()
    End Sub

    Public Sub SetOption(criteria As OptionCriteria)
        Dim option_exists As Boolean

        ' Existence is checked before any default is applied, and it decides between updating the
        ' row and adding a new one.
        option_exists = _optionsDal.Value.DoesOptionExist(criteria)

        ' A blank OptionValue is filled from DefaultStringValue, else DefaultIntegerValue, which
        ' changes the caller's criteria object in place; with no defaults the blank value is
        ' stored as given.
        If String.IsNullOrWhiteSpace(criteria.OptionValue) AndAlso Not String.IsNullOrWhiteSpace(criteria.DefaultStringValue) Then
            criteria.OptionValue = criteria.DefaultStringValue
        ElseIf String.IsNullOrWhiteSpace(criteria.OptionValue) AndAlso criteria.DefaultIntegerValue.HasValue Then
            criteria.OptionValue = criteria.DefaultIntegerValue.Value
        End If

        If option_exists Then
            _optionsDal.Value.SetOption(criteria)
        Else
            _optionsDal.Value.AddOption(criteria)
        End If
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub SetAuditingTriggers()
        ' audit_trigger_options is read as yes/true and the result is passed to the DAL for the
        ' Options table trigger.
        Dim audit_trigger_options = GetBooleanOption(New OptionCriteria("audit_trigger_options"))
        _utilitiesDal.Value.SetAuditingTrigger("Options", audit_trigger_options)
    End Sub

    Public Function TestDatabaseConnection(server As String, database As String) As Boolean
        Dim built_string As New SqlConnectionStringBuilder

        built_string.DataSource = server
        ' Windows integrated security is always used here; any exception from Open returns False,
        ' and Using disposes the connection on both paths.
        built_string.IntegratedSecurity = True
        built_string.InitialCatalog = database

        Using connection As New SqlConnection(built_string.ConnectionString)
            Try
                connection.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Creates a new SqlConnection string with the specified parameters.
    ''' </summary>
    ''' <param name="server">Server to connect to.</param>
    ''' <param name="database">Database to connect to.</param>
    ''' <param name="useIntegratedSecurity">Whether integrated security is being used.</param>
    ''' <param name="username">The SQL account to impersonate.</param>
    ''' <param name="password">The SQL account's password.</param>
    ''' <returns>Connection string.</returns>
    Public Function CreateConnectionString(server As String, database As String, useIntegratedSecurity As Boolean, Optional username As String = "", Optional password As String = "") As String
        Dim builder As New SqlConnectionStringBuilder
        builder.DataSource = server
        builder.IntegratedSecurity = useIntegratedSecurity
        builder.InitialCatalog = database

        ' SQL credentials are added only when integrated security is off and both username and
        ' password are non-blank; otherwise the string carries no credentials.
        If Not useIntegratedSecurity Then
            If Not String.IsNullOrWhiteSpace(username) Then
                If Not String.IsNullOrWhiteSpace(password) Then
                    builder.UserID = username
                    builder.Password = password
                End If
            End If
        End If

        Return builder.ConnectionString
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Public Sub UpdateDatabase(targetMigration As String)
        Dim config As New Configuration()
        Dim databaseInfo As DbConnectionInfo = New DbConnectionInfo(_connectionString, "System.Data.SqlClient")

        config.TargetDatabase = databaseInfo
        Dim dbMigrator = New DbMigrator(config)
        ' Update with a target migration moves the database up or down to that migration, so
        ' naming an earlier ID reverts the later ones.
        dbMigrator.Update(targetMigration)
    End Sub

    Public Sub UpdateDocuProServerInfo(args As DPServerInfoArgs)
        ' A blank SQLServerVersion is filled from the server before saving; the record is then
        ' updated when one exists, else added.
        If String.IsNullOrWhiteSpace(args.SQLServerVersion) Then
            args.SQLServerVersion = _utilitiesDal.Value.GetSqlServerVersionInfo()
        End If

        If _utilitiesDal.Value.DoesServerInfoRecordExists() Then
            _utilitiesDal.Value.UpdateDocuProServerInfo(args)
        Else
            _utilitiesDal.Value.AddDocuProServerInfo(args)
        End If
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub UpdateExportProfileLastExportDateTime(profileId As Integer, dateTime As DateTime)
        _utilitiesDal.Value.UpdateExportProfileLastExportDateTime(profileId, dateTime)
    End Sub

    Public Sub UpdateWorkstationDetails(docuProVersion As String)
        Dim args As New UpdateWorkstationDetailsArgs
        ' Facts are gathered from WMI, the registry, the screen list, a file version and a ping,
        ' then saved against the Windows user and machine name.
        args.CPU = _GetCPUInformation()
        args.DocuProVersion = docuProVersion
        args.IsInternetConnected = _IsInternetConnected.ToString
        ' Bytes divided by 1048576 give MB, e.g. 8589934592 bytes becomes "8,192 MB" with the
        ' current culture's group separator.
        args.Memory = String.Format("{0} MB", Math.Round(My.Computer.Info.TotalPhysicalMemory / 1048576).ToString("N0"), 2).ToString
        ' Trim removes the trailing space when the service pack text is empty.
        args.OperatingSystem = $"{My.Computer.Info.OSFullName.ToString()} {Environment.OSVersion.ServicePack.ToString()}".Trim
        args.WindowsUser = Environment.UserName
        args.WorkstationName = Environment.MachineName
        args.CPUArchitechture = If(Environment.Is64BitOperatingSystem, "x64", "x86")
        args.Domain = Environment.UserDomainName
        args.ComputerDescription = _GetComputerDescription()
        args.ScreenResolution = _GetScreenResolution()
        args.MaxDotNetVersion = _GetMaxDotNetVersion()
        args.ShellVersion = _GetShellVersion()

        ' The existing-record check keys on Windows user plus machine name, so one machine can
        ' hold a record per user.
        If _utilitiesDal.Value.DoesWorkstationInformationRecordExist(args.WindowsUser, args.WorkstationName) Then
            _utilitiesDal.Value.UpdateWorkstationDetails(args)
        Else
            _utilitiesDal.Value.AddWorkstationDetails(args)
        End If
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Sub RebuildDatabaseIndexes()
        _utilitiesDal.Value.RebuildDatabaseIndexes()
    End Sub

    Public Sub ResetFormPositions(userID As Long, workstation As String)
        Dim workstationOptions = GetType(WorkStationWindowSettingsKeys)
        ' Every public static field of WorkStationWindowSettingsKeys, inherited ones included
        ' through FlattenHierarchy, is read by reflection, and its value is used as an option key.
        Dim lists As FieldInfo() = workstationOptions.GetFields(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.FlattenHierarchy)
        Dim finalResults = From fields In lists Select fields.GetValue(Nothing)

        For Each item In finalResults
            ' Each such key is set to "50" for this workstation, so a field added to that keys
            ' type joins this reset without further code.
            SetOption(New OptionCriteria With {.OptionKey = item.ToString, .WorkstationName = workstation, .OptionValue = "50"})
        Next

        ' These grid and newsfeed positions are stored per user rather than per workstation, so
        ' they are reset by userID.
        SetOption(New OptionCriteria With {.OptionKey = "customer_grid_location_x", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "customer_grid_location_y", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "fullcommunitynewsfeed_location_x", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "fullcommunitynewsfeed_location_y", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "titleEdit_grid_location_x", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "titleEdit_grid_location_y", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "instrument_grid_location_x", .UserId = userID, .OptionValue = "50"})
        SetOption(New OptionCriteria With {.OptionKey = "instrument_grid_location_y", .UserId = userID, .OptionValue = "50"})
    End Sub

    Public Sub SaveDefaultZoom(zoomType As DefaultZoomTypes, machineName As String, defaultZoom As String)
        ' Writes the same three keys GetDefaultZoom reads; any other zoom type is ignored.
        Select Case zoomType
            Case DefaultZoomTypes.View
                SetOption(New OptionCriteria("default_zoom") With {.WorkstationName = machineName, .OptionValue = defaultZoom})
            Case DefaultZoomTypes.ViewBB
                SetOption(New OptionCriteria("default_zoom_bv") With {.WorkstationName = machineName, .OptionValue = defaultZoom})
            Case DefaultZoomTypes.ViewHI
                SetOption(New OptionCriteria("default_zoom_hi") With {.WorkstationName = machineName, .OptionValue = defaultZoom})
        End Select
    End Sub

    Public Sub SaveZipCode(zipCode As ZipCodeEntity)
        ' A ZipCodeId of 0 marks a new record to add; any other ID updates the existing one.
        If zipCode.ZipCodeId = 0 Then
            _utilitiesDal.Value.AddZipCode(zipCode)
        Else
            _utilitiesDal.Value.UpdateZipCode(zipCode)
        End If
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetRegistrarOnDate(targetDate As Date?) As String
        Return _utilitiesDal.Value.GetRegistrarOnDate(targetDate)
    End Function

#End Region

#Region "Private Methods"

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.RequiresRegistryAccess)>
    Private Function _GetComputerDescription() As String
        Dim description As String = String.Empty

        Try
            Dim keyName As String =
                "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\lanmanserver\parameters"
            ' Reads the srvcomment value; a missing value returns String.Empty, and any registry
            ' error returns "Unable to obtain".
            Dim Res As Object = Microsoft.Win32.Registry.GetValue(keyName, "srvcomment", Nothing)

            If Not Res Is Nothing Then
                description = CType(Res, String)
            End If
        Catch ex As Exception
            description = "Unable to obtain"
        End Try

        Return description
    End Function

    Private Function _GetCPUInformation() As String
        Dim cpuInformation As String = String.Empty
        Dim Search = New ManagementObjectSearcher("Select * from Win32_Processor")
        Dim results As ManagementObjectCollection = Search.Get()

        For Each MgtObj As ManagementObject In results
            ' Each processor adds "Name - MaxClockSpeed, ", and the final Trim then TrimEnd drop
            ' the trailing ", ".
            cpuInformation += String.Format("{0} - {1}, ", MgtObj("Name"), MgtObj("MaxClockSpeed"))
        Next

        Return cpuInformation.Trim.TrimEnd(",")
    End Function

    Private Function _Get45PlusFromRegistry() As String
        Dim version As String = String.Empty

        ' Opens the 32-bit registry view of HKLM; a Release value under v4\Full is mapped to a
        ' version name, else String.Empty is returned so the caller falls back.
        Using ndpKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32).OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")
            If ndpKey IsNot Nothing AndAlso ndpKey.GetValue("Release") IsNot Nothing Then
                version = _GetDotNetVersionFromRelease(CInt(ndpKey.GetValue("Release")))
            End If
        End Using

        Return version
    End Function

    Private Function _GetDotNetVersionFromRelease(releaseKey As Integer) As String
        Dim result As String = String.Empty

        ' Thresholds are checked from highest to lowest and the first match wins, e.g. 394802 and
        ' 394803 both give "4.6.2", and anything below 378389 gives String.Empty.
        If releaseKey > 461808 Then
            result = "> 4.7.2"
        ElseIf releaseKey = 461808 Then
            result = "4.7.2"
        ElseIf releaseKey >= 461308 Then
            result = "4.7.1"
        ElseIf releaseKey >= 460798 Then
            result = "4.7"
        ElseIf releaseKey >= 394802 Then
            result = "4.6.2"
        ElseIf releaseKey >= 394254 Then
            result = "4.6.1"
        ElseIf releaseKey >= 393295 Then
            result = "4.6"
        ElseIf releaseKey >= 379893 Then
            result = "4.5.2"
        ElseIf releaseKey >= 378675 Then
            result = "4.5.1"
        ElseIf releaseKey >= 378389 Then
            result = "4.5"
        End If

        Return result
    End Function

    Private Function _GetMaxDotNetVersion() As String
        ' An empty result means no Release value was mapped, which triggers the older per-version
        ' scan.
        Dim maxVersion As String = _Get45PlusFromRegistry()

        If String.IsNullOrWhiteSpace(maxVersion) Then
            'version < 4.5
            maxVersion = _GetUpTo4FromRegistry()
        End If

        Return maxVersion
    End Function

    Private Function _GetUpTo4FromRegistry() As String
        Dim version As String = String.Empty

        ' An empty machine name makes OpenRemoteBaseKey open the local HKLM; each NDP subkey whose
        ' name starts with "v" is read in turn.
        Using ndpKey = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, "").OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\")
            For Each versionKeyName As String In ndpKey.GetSubKeyNames()
                If versionKeyName.StartsWith("v", StringComparison.OrdinalIgnoreCase) Then
                    Dim versionKey As Microsoft.Win32.RegistryKey = ndpKey.OpenSubKey(versionKeyName)
                    ' version is overwritten for each v-key and, when a key has no Version of its
                    ' own, by each of its subkeys, so the value read last is the one returned.
                    version = CStr(versionKey.GetValue("Version", ""))
                    Dim servicePack As String = versionKey.GetValue("SP", "").ToString()
                    Dim install As String = versionKey.GetValue("Install", "").ToString()

                    If String.IsNullOrWhiteSpace(version) Then
                        For Each subKeyName As String In versionKey.GetSubKeyNames()
                            Dim subKey As Microsoft.Win32.RegistryKey = versionKey.OpenSubKey(subKeyName)
                            version = CStr(subKey.GetValue("Version", ""))

                            If version <> "" Then
                                servicePack = subKey.GetValue("SP", "").ToString()
                            End If

                            install = subKey.GetValue("Install", "").ToString()
                        Next
                    End If
                End If
            Next
        End Using

        Return version
    End Function

    Private Function _GetMenuItemDisplayText(formatString As String) As String
        ' The template is split on spaces; segments containing "{" name an option key once the
        ' braces are removed, and other segments are copied as they are.
        Dim displayTextBuilder() As String = formatString.Split(" "c)
        Dim displayText As String = String.Empty
        Dim optionKey As String = String.Empty
        Dim optionValue As String = String.Empty

        For Each segment As String In displayTextBuilder
            If segment.Contains("{") Then
                'lookup option
                optionKey = segment.Replace("{", String.Empty).Replace("}", String.Empty)
                optionValue = _optionsDal.Value.GetOptionValue(New OptionCriteria(optionKey))

                ' For pay_order_inst, a numeric value is an instrument ID and is replaced by that
                ' instrument's name in proper case.
                If IsNumeric(optionValue) AndAlso optionKey.Equals("pay_order_inst", StringComparison.OrdinalIgnoreCase) Then
                    'lookup actual instrument description
                    Dim instrumentDal = New InstrumentDal(_connectionString)
                    Dim instrument As InstrumentEntity = instrumentDal.GetInstrumentEntity(CInt(optionValue), False)
                    optionValue = StrConv(instrument.Name, VbStrConv.ProperCase)
                End If

                ' Any referenced option that is blank makes the whole result empty, which
                ' GetAvailableMenuItemsText treats as a cue to use the plain DisplayText.
                If String.IsNullOrWhiteSpace(optionValue) Then
                    'no value set? return empty string/display text
                    displayText = String.Empty
                    Return displayText
                End If

                ' Each part is prefixed with a space that the final Trim removes, e.g. "Open {k}"
                ' with option k set to "Deeds" gives "Open Deeds".
                displayText = $"{displayText} {optionValue}"
            Else
                displayText = $"{displayText} {segment}"
            End If
        Next

        Return displayText.Trim()
    End Function

    Private Function _GetShellVersion() As String
        Dim version As String = String.Empty
        ' Looks for DocuProShell.exe beside the running application and reports its file version,
        ' or String.Empty when the file is absent.
        Dim filePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DocuProShell.exe")

        If File.Exists(filePath) Then
            Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(filePath)
            version = versionInfo.FileVersion
        End If

        Return version
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.RequiresDisplayHardware)>
    Private Function _GetScreenResolution() As String
        Dim screenResolution As String = String.Empty

        Try
            For Each s As Screen In Screen.AllScreens
                Dim DeviceName As String = s.DeviceName

                Dim DeviceName_manipulated As String

                ' Device names can carry a null character, so text from the first Chr(0) onward is
                ' cut off before formatting.
                If (DeviceName.IndexOf(Chr(0)) = -1) Then
                    DeviceName_manipulated = DeviceName
                Else
                    DeviceName_manipulated = Microsoft.VisualBasic.Left(DeviceName, DeviceName.IndexOf(Chr(0)))
                End If

                ' Each screen adds "name - WidthxHeight; ", so the string ends with "; ", and any
                ' exception replaces the whole result with "Unable to obtain".
                screenResolution += $"{DeviceName_manipulated} - {s.Bounds.Width}x{s.Bounds.Height}; "
            Next

        Catch ex As Exception
            screenResolution = "Unable to obtain"
        End Try

        Return screenResolution
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TestInProgress)>
    Public Function GetWorkstationNames() As List(Of String)
        Return _utilitiesDal.Value.GetWorkstationNames()
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Private Sub _InitializeDals()
        ' The factories run on the first .Value of each Lazy and read _connectionString at that
        ' moment; Lazy's default mode is thread-safe, so each DAL is built at most once per
        ' processor.
        _eventLogDal = New Lazy(Of EventLogDal)(Function() _LoadEventLogDal)
        _utilitiesDal = New Lazy(Of UtilitiesDal)(Function() _LoadUtilitiesDal)
        _optionsDal = New Lazy(Of OptionsDal)(Function() _LoadOptionsDal)
    End Sub

    Private Function _IsInternetConnected() As Boolean
        Dim isConnected As Boolean

        ' Pings the ConnectivityCheckHost app setting, or a public web host when it is unset; a
        ' reply sets True.
        If My.Computer.Network.Ping(If(System.Configuration.ConfigurationManager.AppSettings("ConnectivityCheckHost"), "www.Google.com")) Then
            isConnected = True
        End If

        Return isConnected
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Private Function _LoadEventLogDal() As EventLogDal
        ' A blank connection string uses the DAL's parameterless constructor; _LoadOptionsDal and
        ' _LoadUtilitiesDal follow the same rule.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New EventLogDal()
        End If

        Return New EventLogDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Private Function _LoadOptionsDal() As OptionsDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New OptionsDal()
        End If

        Return New OptionsDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotRunnableInTestingFramework)>
    Private Function _LoadUtilitiesDal() As UtilitiesDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New UtilitiesDal()
        End If

        Return New UtilitiesDal(_connectionString)
    End Function
#End Region
End Class
