' Reads and writes assorted configuration, reference and audit data through the Entity Framework
' data context, and runs a few raw SQL Server maintenance statements. Each public method opens its
' own context from the stored connection string, does one lookup, insert, update or command, and
' disposes the context before returning. Entities returned to callers are therefore detached from
' any context. The connection string is the only state the methods share. Most lookups use
' SingleOrDefault, which throws when more than one row matches, so callers depend on those keys
' being unique.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Text
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Arguments
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports DocuProCommon.Core.Attributes
Imports SoldaZa.Data
Imports DocuProSecUtil

Namespace DAL
    Public Class UtilitiesDal

#Region " Private Member Declarations "

        ''' <summary>
        ''' Set once by a constructor and read by every method to open a fresh data context, so one
        ''' instance can serve repeated calls without holding a connection open between them.
        ''' </summary>
        Private ReadOnly _connectionString As String

#End Region

#Region " Constructor(s) "

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Completed)>
        Public Sub New()
            ' The parameterless form falls back to the application's configured primary connection
            ' string; the other constructor lets callers point the same code at another database.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Completed)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

#End Region

#Region " Public Method(s) "

        ''' <summary>
        ''' This is used to add an record in the EventLog table in the database.
        ''' </summary>
        Public Sub AddEventLog(ByVal eventLogArgs As EventLogArgs)

            ' The user lookup and the insert share this one context, so the resolved UserId is
            ' written with the new row in the same SaveChanges.
            Using db As New DocuProDataContext(_connectionString)

                Dim newEventLog As New EventLogEntity

                ' A user id is looked up only when a name is given and the id is missing or zero.
                ' The match ignores case, so "jsmith" finds the row stored as "JSMITH". The
                ' resolved id is written back into the caller's args object. If no user matches,
                ' SingleOrDefault yields 0, and two case-insensitive matches make it throw.
                If Not String.IsNullOrWhiteSpace(eventLogArgs.UserName) AndAlso (eventLogArgs.UserId Is Nothing OrElse eventLogArgs.UserId = 0) Then
                    eventLogArgs.UserId = (From user In db.UserEntities
                                           Where user.UserName.ToUpper = eventLogArgs.UserName.ToUpper
                                           Select user.UserId).SingleOrDefault
                End If

                With newEventLog
                    .Details = eventLogArgs.Details
                    .DueDateTime = eventLogArgs.DueDateTime
                    .EntryDateTime = eventLogArgs.EntryDateTime
                    ' The event time comes from this process's local clock, not from the database
                    ' server, unlike GetServerDateAndTime.
                    .EventDateTime = Now()
                    .ItemId = eventLogArgs.ItemId
                    .ItemType = eventLogArgs.ItemType
                    .Title = eventLogArgs.Title
                    .UserId = eventLogArgs.UserId
                    .Workstation = eventLogArgs.Workstation
                    .WorkflowTaskId = eventLogArgs.WorkflowTaskId
                End With

                db.EventLogEntities.Add(newEventLog)
                db.SaveChanges()

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Sub BackupDatabase(uncInstallPath As String, databaseName As String, docuproVersion As String)

            Using db As New DocuProDataContext(_connectionString)

                ' The folder is checked and created by this process, but the BACKUP statement
                ' writes the file from the database server, so the path must be reachable from
                ' both machines.
                If Not IO.Directory.Exists(uncInstallPath) Then

                    IO.Directory.CreateDirectory(uncInstallPath)

                End If

                ' A full backup can outlast the default command timeout, so the limit is raised to
                ' 360 seconds for this context only.
                db.Database.CommandTimeout = 360 ' Wait up to 6 minutes

                ' Dots in the version become underscores and a minute-level stamp is appended. For
                ' example, database "Records" with version "3.1.2" gives "Records_3_1_2_" followed
                ' by the MMddyyyy_HHmm stamp. Two runs in the same minute therefore target the
                ' same file name.
                Dim backupFileName As String = String.Format("{0}_{1}_{2}",
                                                             databaseName,
                                                             docuproVersion.Replace(".", "_"),
                                                             Now.ToString("MMddyyyy_HHmm"))

                Dim backupFilePath As String = IO.Path.Combine(uncInstallPath, String.Format("{0}.bak", backupFileName)).TrimEnd("_"c)

                Dim backupSql As String = "BACKUP DATABASE @databaseName TO DISK = @backupFilePath WITH FORMAT, MEDIANAME='DocuProBackups', NAME = @backupName"

                ' SQL Server refuses BACKUP inside a user transaction, so the command is told not
                ' to wrap itself in one. The name, path and label travel as parameters rather than
                ' being spliced into the statement text.
                db.Database.ExecuteSqlCommand(TransactionalBehavior.DoNotEnsureTransaction, backupSql,
                                              New SqlParameter("@databaseName", databaseName),
                                              New SqlParameter("@backupFilePath", backupFilePath),
                                              New SqlParameter("@backupName", "Full backup of " & databaseName))

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.SaveMethod)>
        Public Sub AddExportProfile(exportProfileEntity As ExportProfileEntity)

            Using db As New DocuProDataContext(_connectionString)

                ' The caller's entity is attached to this short-lived context and inserted; once
                ' SaveChanges runs, its generated key is available on the caller's object.
                db.ExportProfileEntities.Add(exportProfileEntity)
                db.SaveChanges()

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.SaveMethod)>
        Public Sub AddDocuProServerInfo(args as DPServerInfoArgs)

            Using db As New DocuProDataContext(_connectionString)

                ' Inserts a new snapshot row every time it is called; UpdateDocuProServerInfo is
                ' the path that rewrites an existing row instead.
                Dim serverInfo = New ServerInfoEntity

                With serverInfo
                    .DateStamp = Now
                    .ServerName = args.ServerName
                    .ServerIP = args.ServerIP
                    .DocuProServerVersion = args.DocuProServerVersion
                    .OperatingSystem = args.OperatingSystem
                    .SQLServerName = args.SQLServerName
                    .SQLServerVersion = args.SQLServerVersion
                    .CPU = args.CPU
                    .Memory = args.Memory
                    .FreeDiskSpace = args.FreeDiskSpace
                End With

                db.ServerInfoEntities.Add(serverInfo)
                db.SaveChanges()

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.SaveMethod)>
        Public Sub AddZipCode(zipCode As ZipCodeEntity)

            Using db As New DocuProDataContext(_connectionString)

                db.ZipCodeEntities.Add(zipCode)
                db.SaveChanges()

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DtoCopy)>
        Public Sub UpdateZipCode(zipCode As ZipCodeEntity)

            Using db As New DocuProDataContext(_connectionString)

                ' Looks up the stored row by id and copies every field from the caller's object
                ' onto it, so the change tracker saves only the columns whose values differ.
                Dim zipCodeEntity = (From zce In db.ZipCodeEntities
                                     Where zce.ZipCodeId = zipCode.ZipCodeId
                                     Select zce).SingleOrDefault

                ' An unknown id is ignored silently; no row is inserted and no error is raised.
                If zipCodeEntity Is Nothing Then Return

                zipCodeEntity.ZipCodeId = zipCode.ZipCodeId
                zipCodeEntity.City = zipCode.City
                zipCodeEntity.County = zipCode.County
                zipCodeEntity.Lat = zipCode.Lat
                zipCodeEntity.Lon = zipCode.Lon
                zipCodeEntity.State = zipCode.State
                zipCodeEntity.Type = zipCode.Type
                zipCodeEntity.Zip = zipCode.Zip

                db.SaveChanges()

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.SaveMethod)>
        Public Sub AddWorkstationDetails(args as UpdateWorkstationDetailsArgs)

            Using db As New DocuProDataContext(_connectionString)

                ' Both DateStamp and FirstRunDateTime get the current time on insert.
                ' UpdateWorkstationDetails later refreshes only DateStamp, so FirstRunDateTime
                ' keeps the first time seen.
                Dim workstationDetail = New WorkstationDetailEntity

                With workstationDetail
                    .CPU = args.CPU
                    .DateStamp = Now
                    .DocuProVersion = args.DocuProVersion
                    .FirstRunDateTime = Now
                    .IsInternetConnected = args.IsInternetConnected
                    .Memory = args.Memory
                    .OperatingSystem = args.OperatingSystem
                    .WindowsUser = args.WindowsUser
                    .WorkstationName = args.WorkstationName
                    .Domain = args.Domain
                    .ScreenResolution = args.ScreenResolution
                    .ComputerDescription = args.ComputerDescription
                    .CPUArchitechture = args.CPUArchitechture
                    .MaxDotNet = args.MaxDotNetVersion
                    .ShellVersion = args.ShellVersion
                End With

                db.WorkstationDetailEntities.Add(workstationDetail)
                db.SaveChanges()

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DeleteMethod)>
        Public Sub DeleteExportProfile(profileId As Integer)

            Using db As New DocuProDataContext(_connectionString)

                ' A missing profile id is a no-op, so deleting the same id twice does not fail.
                Dim exportProfileEntity = (From exportProfile In db.ExportProfileEntities
                                           Where exportProfile.ProfileID = profileId
                                           Select exportProfile).SingleOrDefault

                If exportProfileEntity IsNot Nothing Then

                    db.ExportProfileEntities.Remove(exportProfileEntity)
                    db.SaveChanges()

                End If

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.RemoveMethod)>
        Public Sub DeleteZipCode(zipCodeEntity As ZipCodeEntity)

            Using db As New DocuProDataContext(_connectionString)

                ' Only the ZipCodeId of the passed entity is used. The row is re-read in this
                ' context because an entity from another, disposed context cannot be removed here
                ' directly.
                Dim zce = (From zce1 In db.ZipCodeEntities
                           Where zce1.ZipCodeId = zipCodeEntity.ZipCodeId
                           Select zce1).FirstOrDefault

                If zce IsNot Nothing Then

                    db.ZipCodeEntities.Remove(zce)
                    db.SaveChanges()

                End If

            End Using

        End Sub

        ''' <summary>
        ''' Returns True if the specified export already exists using the profile name.
        ''' </summary>
        ''' <param name="profileName">The name of the Export Profile being examined.</param>
        ''' <param name="workstationName">The name of the workstation to be included with the profile name.</param>
        ''' <returns>True if the specified export already exists.</returns>
        Public Function DoesExportProfileExistForWorkstation(profileName As String, workstationName As String) As Boolean

            Dim doesProfileExist As Boolean = False

            Using db As New DocuProDataContext(_connectionString)

                ' Both name and workstation must match exactly as SQL Server compares them, so the
                ' same profile name on another workstation does not count.
                doesProfileExist = (From entity In db.ExportProfileEntities
                                    Where entity.Name = profileName And
                                        entity.Workstation = workstationName).Any

            End Using

            Return doesProfileExist

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DtoCopy)>
        Public Sub UpdateExportProfileLastExportDateTime(profileId As Integer, dateTime As DateTime)

            Using db As New DocuProDataContext(_connectionString)

                ' Only LastExport changes; if the profile has been deleted meanwhile, the call
                ' does nothing.
                Dim exportProfileEntity = (From exportProfile In db.ExportProfileEntities
                                           Where exportProfile.ProfileID = profileId
                                           Select exportProfile).SingleOrDefault

                If exportProfileEntity IsNot Nothing Then

                    exportProfileEntity.LastExport = dateTime
                    db.SaveChanges()

                End If

            End Using

        End Sub

        ''' <summary>
        ''' Checks to see if there are any server information records in the database.
        ''' </summary>
        ''' <returns>True or False.</returns>
        Public Function DoesServerInfoRecordExists() As Boolean

            Using db As New DocuProDataContext(_connectionString)

                Dim serverInfoEntities = From workstationDetail In db.ServerInfoEntities
                                         Select workstationDetail

                ' Any translates to an existence test on the server, so no rows are loaded. True
                ' means at least one server info row exists, of any content.
                Return serverInfoEntities.Any

            End Using

        End Function

        ''' <summary>
        ''' Returns true if the Windows user and Workstation name already exists for future logging.
        ''' </summary>
        ''' <param name="windowsUser">Name of the logged in Windows User account.</param>
        ''' <param name="workstationName">Name of the current workstation.</param>
        ''' <returns>Boolean value of True if there is already a record in the database or not.</returns>
        Public Function DoesWorkstationInformationRecordExist(windowsUser As String, workstationName As String) As Boolean

            Using db As New DocuProDataContext(_connectionString)

                ' Check to see if the record already exists.
                Dim workstationDetailEntities = From workstationDetail In db.WorkstationDetailEntities
                                                Where workstationDetail.WindowsUser = windowsUser And
                                                    workstationDetail.WorkstationName = workstationName

                ' The pair of Windows user and workstation name is the key that
                ' UpdateWorkstationDetails also matches on, so a true result here means an update
                ' will find a row.
                Return workstationDetailEntities.Any

            End Using

        End Function

        Public Function GetClassComboBoxItems() As List(Of StandardComboBoxItem)

            Using db As New DocuProDataContext(_connectionString)

                ' Sorting and projection run in SQL, returning one item per class with its name as
                ' the text and its id as the value.
                Dim results = From foundClass In db.ClassEntities
                              Order By foundClass.ClassName
                              Select New StandardComboBoxItem With {
                                  .DisplayText = foundClass.ClassName,
                                  .Value = foundClass.ClassId
                              }

                Return results.ToList

            End Using

        End Function

        ''' <summary>
        ''' Used to setup the Fee Calculation screen, this function determines the maximum possible length that 
        ''' a value may be input on the form by looking at the database table/column information.
        ''' </summary>
        ''' <returns>The list of input length restrictions.</returns>
        Public Function GetFeeInputLengths() As List(Of StringIntegerContainer)

            ' Each entry pairs the name of a FeeInputInternalTypes member with a column length, so
            ' the screen can look limits up by the enum name rather than by position.
            Dim result = New List(Of StringIntegerContainer)

            Using db As New DocuProDataContext(_connectionString)

                ' AssessorNumbers.AssessorNumber
                Dim assessorNumberLength = db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.AssessorNumbers', 'AssessorNumber')").SingleOrDefault
                ' COL_LENGTH reports the defined length in bytes, and SqlQuery reads it as a
                ' Short.
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.AssessorNumber),
                                                      assessorNumberLength))

                ' DocInstruments.Book
                Dim bookLength = db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.DocInstruments', 'Book')").SingleOrDefault
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.Book),
                                                      bookLength))

                ' Documents.FileNumber
                Dim fileNumberLength = db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.Documents', 'FileNumber')").SingleOrDefault
                ' The RecordingNumber input is limited by the Documents.FileNumber column even
                ' though the names differ.
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.RecordingNumber),
                                                      fileNumberLength))

                ' Parties.PartyName
                Dim partyNameLength = db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.Parties', 'PartyName')").SingleOrDefault
                ' Grantor and Grantee are both stored in Parties.PartyName, so one query supplies
                ' the limit for two entries.
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.Grantor),
                                                      partyNameLength))
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.Grantee),
                                                      partyNameLength))

                ' DocInstruments.Page
                Dim pageLength = db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.DocInstruments', 'Page')").SingleOrDefault
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.Page),
                                                      pageLength))

                ' TorrensCertificates.CertificateNumber
                Dim certificateNumberLength = db.Database.SqlQuery(Of Short)("SELECT COL_LENGTH('dbo.TorrensCertificates', 'CertificateNumber')").SingleOrDefault
                result.Add(New StringIntegerContainer(System.Enum.GetName(GetType(FeeInputInternalTypes), FeeInputInternalTypes.TorrensNumber),
                                                      certificateNumberLength))

            End Using

            Return result

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function LoadDocumentProField(field As DocumentProField) As DocumentProField

            ' A new object is returned rather than the argument being changed. The four identity
            ' properties are always copied, while DataType and MaxLength are set only when the
            ' column is found.
            Dim result As New DocumentProField

            Dim sql As New StringBuilder
            result.TableName = field.TableName
            result.DocumentProFieldName = field.DocumentProFieldName
            result.Field = field.Field
            result.PropertyFieldName = field.PropertyFieldName

            sql.Append("SELECT ")
            sql.Append("t.name 'DataType', ")
            ' max_length is cast to text so it binds to the String MaxLength property of
            ' _ColumnTypeAndLength. That also lets -1 be swapped for the word MAX below.
            sql.Append("CAST(c.max_length as varchar(15)) 'MaxLength' ")
            sql.Append("FROM sys.columns c ")
            sql.Append("INNER JOIN ")
            sql.Append("sys.types t ON c.user_type_id = t.user_type_id ")
            ' OBJECT_NAME ignores the schema, so a table name that exists in two schemas can
            ' return two rows, and SingleOrDefault then throws.
            sql.Append("WHERE OBJECT_NAME(c.object_id) = @tableName ")
            sql.Append("AND c.Name = @fieldName")

            Using db As New DocuProDataContext(_connectionString)

                ' Null table or field names are sent as empty strings, which simply match no
                ' column and leave DataType and MaxLength unset.
                Dim docuProFields = db.Database.SqlQuery(Of _ColumnTypeAndLength)(sql.ToString,
                                                                             New SqlParameter("@tableName", If(field.TableName, String.Empty)),
                                                                             New SqlParameter("@fieldName", If(field.DocumentProFieldName, String.Empty)))

                Dim DocuProField = docuProFields.SingleOrDefault
                If DocuProField IsNot Nothing Then
                    result.DataType = DocuProField.DataType
                    ' SQL Server reports -1 for varchar(max)-style columns, so a column of that
                    ' kind yields "MAX" instead of "-1", while an nvarchar(50) column comes back
                    ' as "100", its byte length.
                    result.MaxLength = If(DocuProField.MaxLength.Equals("-1", StringComparison.OrdinalIgnoreCase), "MAX", DocuProField.MaxLength)
                End If

            End Using

            Return result

        End Function

        ''' <summary>
        ''' Gets the specified ExportProfileEntity.
        ''' </summary>
        ''' <param name="profileIdToCopy">The profile ID to be retrieved.</param>
        ''' <returns>The specified ExportProfileEntity.</returns>
        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function GetEpxortProfile(profileIdToCopy As Integer) As ExportProfileEntity

            Using db As New DocuProDataContext(_connectionString)

                ' Returns Nothing for an unknown id. The entity is detached once the context is
                ' disposed, so changes to it are not saved by this class.
                Dim results = (From exportProfileEntity In db.ExportProfileEntities
                               Where exportProfileEntity.ProfileID = profileIdToCopy
                               Select exportProfileEntity).SingleOrDefault

                Return results

            End Using

        End Function

        ''' <summary>
        ''' Gets a list of StandardComboBoxItem objects.
        ''' </summary>
        ''' <returns>Collection of StandardComboBoxItem objects.</returns>
        Public Function GetExportProfileComboBoxItems(criteria As ExportProfileCriteria) As List(Of StandardComboBoxItem)

            Using db As New DocuProDataContext(_connectionString)

                Dim result = From exportProfileEntity In db.ExportProfileEntities
                             Select exportProfileEntity

                ' The exclusion and inclusion filters stack. With ExcludedWorkstation "WS1" and
                ' WorkstationFilter "WS2", only WS2 profiles remain; with the same name in both,
                ' nothing remains.
                If Not String.IsNullOrWhiteSpace(criteria.ExcludedWorkstation) Then

                    result = From entity In result
                             Where entity.Workstation <> criteria.ExcludedWorkstation

                End If

                If Not String.IsNullOrWhiteSpace(criteria.WorkstationFilter) Then

                    result = From entity In result
                             Where entity.Workstation = criteria.WorkstationFilter

                End If

                ' With IncludeWorkstationNameInListItemText set, a profile named "Daily" on "WS2"
                ' shows as "Daily - WS2"; otherwise just "Daily".
                Dim comboBoxItems = (From entity In result
                                     Select New StandardComboBoxItem With {
                                         .DisplayText = entity.Name & If(criteria.IncludeWorkstationNameInListItemText,
                                                                         " - " & entity.Workstation,
                                                                         String.Empty),
                                         .Value = entity.ProfileID
                                     }).ToList

                ' Sorting happens in memory after projection, so the order follows the full
                ' display text, including any workstation suffix.
                Return comboBoxItems.OrderBy(Function(item) item.DisplayText).ToList

            End Using

        End Function

        ''' <summary>
        ''' Used to calculate the number of days remaining until license key expiration. READ CAREFULLY!!!  To run a unit test, this
        ''' method will allow an incoming variable to act as an override to the numbers of days remaining from the actual data based
        ''' license key entry. This is so tests will never fail if 30 days, zero days or negative numbers of days remaining is used.
        ''' </summary>
        ''' <param name="moduleKey">0=DocuPRO, 1=Auditor, 2=Accountant (May also be used for modules in the future)</param>
        ''' <param name="overrideDaysRemaining">If 0 (Zero), then calculate the license key DaysRemaing, otherwise use this varaiable</param>
        ''' <param name="server">The name of the server</param>
        ''' <param name="database">The name of the database</param>
        ''' <returns>Returns an integer containing the verified number of days remaining before license expiration.</returns>
        Public Function GetLicenseDaysRemaining(moduleKey As String, overrideDaysRemaining As Integer, server As String, database As String) As Integer

            ' Return 0 if the license key has expired. It cannot go below Zero because it could cause problems with the DB field numbers
            Dim daysRemaining As Integer = overrideDaysRemaining

            ' If this is not 0, then bypass the licensing logic below.  This fixes the unit test logic errors.
            If overrideDaysRemaining <= 0 Then

                Using db As New DocuProDataContext(_connectionString)

                    Dim securityUtility As New Security()
                    Dim decryptedLicenseKey As String = String.Empty
                    Dim expDate As String = String.Empty
                    Dim encodedDomain As String = String.Empty
                    Dim serverDatabaseHash As String
                    Dim serverDatabaseHashIsValid As Boolean = False

                    ' SingleOrDefault throws if two license rows share a module key. With no row,
                    ' the hash check below never runs, so the result is 0.
                    Dim licenseKey = (From licenseKey1 In db.LicenseKeyEntities
                                      Where licenseKey1.ModuleKey = moduleKey
                                      Select licenseKey1.Key).SingleOrDefault

                    If licenseKey IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(licenseKey) Then

                        decryptedLicenseKey = securityUtility.Decrypt(licenseKey, "YOUR_LICENSE_KEY_PASSPHRASE")

                        ' The 50-character minimum keeps the substring reads in range, the
                        ' furthest being offsets 21 to 44. Shorter text leaves both the expiry
                        ' date and the encoded value empty.
                        If decryptedLicenseKey.Length >= 50 Then

                            ' The expiry date is assembled as slash-separated parts from offsets
                            ' 7–8, 9–10 and 3–6 of the decrypted text. Whether IsDate accepts it
                            ' follows the current culture's date parsing.
                            expDate = decryptedLicenseKey.Substring(7, 2) & "/" &
                                decryptedLicenseKey.Substring(9, 2) & "/" &
                                decryptedLicenseKey.Substring(3, 4)

                            encodedDomain = decryptedLicenseKey.Substring(21, 24)

                        End If

                        If IsDate(expDate) Then

                            ' Whole days from today to the expiry date are counted. An expiry ten
                            ' days ahead gives 10; one three days past gives -3, which is clamped
                            ' to 0.
                            daysRemaining = CInt(DateDiff(DateInterval.Day, Today, DateValue(expDate)))

                            If daysRemaining < 0 Then
                                daysRemaining = 0
                            End If

                        End If

                        ' The server and database names are joined with a hyphen before hashing.
                        ' For example, server "SQL01" and database "Records" hash the text
                        ' "SQL01-Records", and that result must equal the 24 characters read from
                        ' the key.
                        serverDatabaseHash = securityUtility.GetHash(server & "-" & database)

                        If encodedDomain = serverDatabaseHash Then
                            serverDatabaseHashIsValid = True
                        End If

                    End If

                    ' Any failed match forces 0, whatever the date gave. When the match succeeds
                    ' but the date is unreadable, the value keeps the starting override, which can
                    ' be 0 or negative.
                    If serverDatabaseHashIsValid = False Then
                        daysRemaining = 0
                    End If

                End Using

            End If

            Return daysRemaining

        End Function

        Public Function GetMenuItemTypeFromDescription(shortcutText As String) As MenuItemTypes

            Using db As New DocuProDataContext(_connectionString)

                Dim result = From mie In db.MenuItemEntities
                             Where mie.DisplayText = shortcutText
                             Select mie.MenuItemTypeID

                ' With no matching display text, SingleOrDefault yields 0, which is cast to the
                ' enum member whose value is 0. Duplicate display texts make it throw.
                Return CType(result.SingleOrDefault, MenuItemTypes)

            End Using

        End Function

        Public Function GetStateEntity(criteria As StateCriteria) As StateEntity

            Using db As New DocuProDataContext(_connectionString)

                Dim result = From stateEntity In db.StateEntities
                             Select stateEntity

                ' The abbreviation and id filters stack when both are set. With neither set, the
                ' query covers every state, and SingleOrDefault throws once more than one exists,
                ' so callers need to supply at least one.
                If Not String.IsNullOrWhiteSpace(criteria.StateAbbreviation) Then

                    result = From item In result
                             Where item.Abbreviation = criteria.StateAbbreviation

                End If

                If criteria.StateId IsNot Nothing Then

                    result = From item In result
                             Where item.StateID = criteria.StateId

                End If

                Return result.SingleOrDefault

            End Using

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function GetStatesForSelection() As List(Of StandardComboBoxItem)

            Using db As New DocuProDataContext(_connectionString)

                Dim result = From stateEntity In db.StateEntities
                             Order By stateEntity.Abbreviation
                             Select New StandardComboBoxItem With {
                                .DisplayText = stateEntity.Abbreviation,
                                .Value = stateEntity.StateID
                                }

                Return result.ToList

            End Using

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function GetStatesForSelection_AbbreviationAndName() As List(Of StateDropDownItem)

            Using db As New DocuProDataContext(_connectionString)

                ' AbbreviationAndName joins with two spaces and a hyphen, as in "MN  - Minnesota";
                ' the Caps form upper-cases only the name part.
                Dim result = (From stateEntity In db.StateEntities
                              Order By stateEntity.Abbreviation
                              Select New StateDropDownItem() With {
                                         .Abbreviation = stateEntity.Abbreviation,
                                         .AbbreviationAndName = stateEntity.Abbreviation & "  - " & stateEntity.Name,
                                         .AbbreviationAndNameCaps = stateEntity.Abbreviation & "  - " & stateEntity.Name.ToUpper,
                                         .EntryText = stateEntity.Entry,
                                         .Name = stateEntity.Name,
                                         .StateId = stateEntity.StateID
                                   }).ToList

                Return result

            End Using

        End Function

        Public Function GetMenuItemEntities() As List(Of MenuItemEntity)

            Using db As New DocuProDataContext(_connectionString)

                ' The entities are materialised before the context closes, so the returned list is
                ' detached and safe to read after this method returns.
                Dim result = From mie In db.MenuItemEntities
                             Order By mie.DisplayText
                             Select mie

                Return result.ToList

            End Using

        End Function

        ''' <summary>
        ''' This method is used to obtain the numbers of migrations ran.
        ''' An Internal mock object for data context is needed for this because it's too difficult to predict count changes.
        ''' This is also needed because __MigrationHistory table is non-existing before EF-Migrations is introduced.  
        ''' And the internal mock data context object can not execute "GetType(__MigrationHistory)" command.
        ''' </summary>
        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DbContextAccess)>
        Public Function GetNumberOfMigrationsRan() As Integer

            Dim result As Integer = 0

            ' The existence test lets this run on databases that have no migration history table
            ' yet, returning 0 instead of failing on the missing table.
            Dim sql As String = "IF (EXISTS (SELECT * " &
                "FROM INFORMATION_SCHEMA.TABLES " &
                "WHERE TABLE_SCHEMA = 'dbo'" &
                " AND  TABLE_NAME = '__MigrationHistory')) " &
                "BEGIN SELECT COUNT([MigrationId]) FROM [__MigrationHistory] END ELSE BEGIN SELECT 0 END"

            Using db As New DocuProDataContext(_connectionString)

                result = db.Database.SqlQuery(Of Integer)(sql).SingleOrDefault

            End Using

            Return result

        End Function

        ''' <summary>
        ''' Gets the name of the Registrar.
        ''' </summary>
        Public Function GetRegistrarOnDate(targetDate As Date?) As String

            Using db As New DocuProDataContext(_connectionString)

                ' With no date given, the registrar name comes straight from the clerk_name
                ' option.
                If Not targetDate.HasValue Then

                    Return _GetDefaultRegistrar(db)

                End If

                ' The exclusive upper bound of the next day means a term starting at any time on
                ' the target day counts. For example, a term that starts at 15:00 on the target
                ' day matches a target given at midnight.
                Dim maxDate = targetDate.Value.AddDays(1)

                ' No Order By is applied, so if several terms match, the row returned is whichever
                ' the database yields first.
                Dim result = (From recorderHistory In db.RecorderTermHistoryEntities
                              Where (recorderHistory.TermStart < maxDate) AndAlso
                                  ((recorderHistory.TermEnd = Nothing) OrElse
                                  (recorderHistory.TermEnd >= targetDate))).FirstOrDefault

                ' When no term history covers the date, the configured default name is used
                ' instead, so the method returns a row value, the option value, or Nothing if that
                ' option is also absent.
                If result Is Nothing Then

                    Return _GetDefaultRegistrar(db)

                End If

                Return result.Name

            End Using

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function GetServerDateAndTime() As DateTime

            Dim now As DateTime

            Using db As New DocuProDataContext(_connectionString)

                Dim result = db.Database.SqlQuery(Of DateTime)("SELECT getdate()")
                ' The time comes from the database server's clock, so it stays consistent across
                ' workstations whose local clocks differ.
                now = result.AsEnumerable.FirstOrDefault

            End Using

            Return now

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Function GetSqlServerVersionInfo() As String

            Dim serverVersionInfo As String = String.Empty

            Using db As New DocuProDataContext(_connectionString)

                ' @@VERSION returns one text row describing the SQL Server build and platform.
                serverVersionInfo = db.Database.SqlQuery(Of String)("SELECT @@Version").SingleOrDefault

            End Using

            Return serverVersionInfo

        End Function

        Public Function GetSystemUserId() As Integer

            Using db As New DocuProDataContext(_connectionString)

                Dim result = From userEntity In db.UserEntities
                             Where userEntity.SystemUser
                             Select userEntity.UserId

                ' Returns 0 when no user is flagged as the system user; with several flagged, an
                ' unspecified one is returned.
                Return result.FirstOrDefault

            End Using

        End Function

        Public Function GetWorkstationNames() As List(Of String)

            Using db As New DocuProDataContext(_connectionString)

                ' Blank and whitespace-only names are filtered out in SQL. Rows are per Windows
                ' user and workstation, and no Distinct is applied, so a workstation used by two
                ' accounts appears twice.
                Dim result = (From wde In db.WorkstationDetailEntities
                              Where wde.WorkstationName IsNot Nothing AndAlso
                                  wde.WorkstationName.Trim <> String.Empty
                              Order By wde.WorkstationName
                              Select wde.WorkstationName).ToList

                Return result

            End Using

        End Function

        Public Function GetZipCodeEntity(zipCode As String) As ZipCodeEntity

            Using db As New DocuProDataContext(_connectionString)

                ' Returns Nothing for an unknown zip; if several rows share the zip, the first one
                ' the database returns is used.
                Return (From zce In db.ZipCodeEntities
                        Where zce.Zip = zipCode
                        Select zce).FirstOrDefault

            End Using

        End Function

        Public Function GetZipCodes() As List(Of ZipCodeEntity)

            Using db As New DocuProDataContext(_connectionString)

                Dim result = From zce In db.ZipCodeEntities
                             Select zce

                Return result.ToList

            End Using

        End Function

        ''' <summary>
        ''' When editing, pass the record's own ZipCodeId as idToExclude so it does not count as a
        ''' clash with itself. The default of -1 leaves every row in the check.
        ''' </summary>
        Public Function IsZipCodeInUse(zipCode As ZipCodeEntity, Optional idToExclude As Integer = -1) As Boolean

            Using db As New DocuProDataContext(_connectionString)

                ' Only the Zip column of the passed entity is compared; city, county and the other
                ' fields play no part in the clash test.
                Dim result = From zce In db.ZipCodeEntities
                             Where zce.Zip = zipCode.Zip And
                                Not zce.ZipCodeId = idToExclude
                             Select zce

                Return result.Any

            End Using

        End Function

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ReadOnly)>
        Public Sub RebuildDatabaseIndexes()

            Using db As New DocuProDataContext(_connectionString)

                Dim sql As New StringBuilder

                sql.AppendLine("DECLARE @TableName varchar(255) ")
                sql.AppendLine("DECLARE TableCursor CURSOR FOR ")
                ' The cursor walks every base table, views excluded, and rebuilds each table's
                ' indexes in turn.
                sql.AppendLine("SELECT table_name FROM information_schema.tables ")
                sql.AppendLine("WHERE table_type = 'base table' ")
                sql.AppendLine("OPEN TableCursor ")
                sql.AppendLine("FETCH NEXT FROM TableCursor INTO @TableName ")
                sql.AppendLine("WHILE @@FETCH_STATUS = 0 ")
                sql.AppendLine("BEGIN ")
                ' The blank index name means all indexes on the table, and 90 is the fill factor
                ' applied to them.
                sql.AppendLine("DBCC DBREINDEX(@TableName,' ',90) ")
                sql.AppendLine("FETCH NEXT FROM TableCursor INTO @TableName ")
                sql.AppendLine("END ")
                sql.AppendLine("CLOSE TableCursor ")
                sql.AppendLine("DEALLOCATE TableCursor ")

                ' Rebuilding every table can take minutes, so the timeout is raised to 600 seconds
                ' for this context.
                db.Database.CommandTimeout = 600
                db.Database.ExecuteSqlCommand(sql.ToString)

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DbContextAccess)>
        Public Sub SetAuditingTrigger(table As String, enabled As Boolean)

            If enabled Then

                Using db As New DocuProDataContext(_connectionString)

                    ' Triggers follow the naming pattern tr_ plus the table name. Any "]" is
                    ' doubled so the name stays inside its brackets; a table "A]B" becomes
                    ' [tr_A]]B] ON [A]]B].
                    db.Database.ExecuteSqlCommand(String.Format("ENABLE TRIGGER [tr_{0}] ON [{0}];", table.Replace("]", "]]")))

                End Using

            Else

                Using db As New DocuProDataContext(_connectionString)

                    db.Database.ExecuteSqlCommand(String.Format("DISABLE TRIGGER [tr_{0}] ON [{0}];", table.Replace("]", "]]")))

                End Using

            End If

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DtoCopy)>
        Public Sub UpdateDocuProServerInfo(args as DPServerInfoArgs)

            Using db As New DocuProDataContext(_connectionString)

                ' The new instance is replaced at once by the query result, so when the table is
                ' empty the variable ends up Nothing and no row is created.
                Dim existingServerInfo = New ServerInfoEntity

                ' Only the first server info row is refreshed; ServerName and ServerIP keep their
                ' stored values.
                existingServerInfo = (From serverInfo In db.ServerInfoEntities
                                      Select serverInfo).FirstOrDefault

                If existingServerInfo IsNot Nothing Then

                    existingServerInfo.DateStamp = Now
                    existingServerInfo.DocuProServerVersion = args.DocuProServerVersion
                    existingServerInfo.OperatingSystem = args.OperatingSystem
                    existingServerInfo.SQLServerName = args.SQLServerName
                    existingServerInfo.SQLServerVersion = args.SQLServerVersion
                    existingServerInfo.CPU = args.CPU
                    existingServerInfo.Memory = args.Memory
                    existingServerInfo.FreeDiskSpace = args.FreeDiskSpace

                    db.SaveChanges()

                End If

            End Using

        End Sub

        <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.DtoCopy)>
        Public Sub UpdateWorkstationDetails(args As UpdateWorkstationDetailsArgs)

            Using db As New DocuProDataContext(_connectionString)

                Dim workstationDetails As WorkstationDetailEntity = Nothing

                ' Check to see if the record already exists.
                Dim workstationDetailEntities = From workstationDetail In db.WorkstationDetailEntities
                                                Where workstationDetail.WindowsUser = args.WindowsUser And
                                                    workstationDetail.WorkstationName = args.WorkstationName

                ' The Windows user and workstation pair must identify at most one row, or
                ' SingleOrDefault throws. A missing pair is ignored, so AddWorkstationDetails must
                ' create the row first.
                workstationDetails = workstationDetailEntities.SingleOrDefault

                If workstationDetails IsNot Nothing Then

                    workstationDetails.CPU = args.CPU
                    workstationDetails.DocuProVersion = args.DocuProVersion
                    workstationDetails.IsInternetConnected = args.IsInternetConnected
                    workstationDetails.MaxDotNet = args.MaxDotNetVersion
                    workstationDetails.Memory = args.Memory
                    workstationDetails.OperatingSystem = args.OperatingSystem
                    workstationDetails.ShellVersion = args.ShellVersion
                    workstationDetails.WindowsUser = args.WindowsUser
                    workstationDetails.WorkstationName = args.WorkstationName
                    workstationDetails.CPUArchitechture = args.CPUArchitechture
                    workstationDetails.Domain = args.Domain
                    workstationDetails.ScreenResolution = args.ScreenResolution
                    workstationDetails.ComputerDescription = args.ComputerDescription
                    ' Only DateStamp is refreshed here, so FirstRunDateTime keeps the time of the
                    ' original insert.
                    workstationDetails.DateStamp = Now

                    db.SaveChanges()

                End If

            End Using

        End Sub

#End Region

#Region " Private Method(s) "

        ''' <summary>
        ''' Get default Registrar.
        ''' </summary>
        ''' <param name="context">The data context.</param>
        ''' <returns>The default Registrar name.</returns>
        Private Function _GetDefaultRegistrar(context As DocuProDataContext) As String

            ' Reads the clerk_name option through the caller's open context rather than opening a
            ' second one. Returns Nothing when the option is absent.
            Dim result = (From options In context.OptionEntities
                          Where options.OptionKey = "clerk_name"
                          Select options.OptionValue).FirstOrDefault

            Return result

        End Function

#End Region

        ''' <summary>The two columns the sys.columns look-up of LoadDocumentProField returns.</summary>
        Private Class _ColumnTypeAndLength
            ''' <summary>
            ''' SqlQuery maps result columns to properties by name, so these names must match the
            ''' DataType and MaxLength aliases in the query.
            ''' </summary>
            Public Property DataType As String
            Public Property MaxLength As String
        End Class

    End Class

End Namespace
