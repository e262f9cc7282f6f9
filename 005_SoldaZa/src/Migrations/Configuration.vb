' Brings the database behind DocuProDataContext up to date with reference data and option changes
' each time Entity Framework migrations call Seed. Seed is a long run of separate blocks. Each
' block is guarded by existing rows, by the office_state and license_control_type options, or by a
' marker option such as Export_Profiles_Encrypted, option_passwords_encrypted or
' assessor_sort_populated, so that one-off conversions are not repeated on later runs. Data is
' changed three ways: through tracked entities saved with SaveChanges, through raw SQL that takes
' effect at once, and through OptionsDal and CustomerDal, which receive only the connection
' string. The private helpers insert the default return methods, sources and their pairings in
' dependency order. They also derive menu item types and security keys from MenuItems enum values,
' and wrap the encryption calls used for export profile passwords.
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core
Imports DocuProSecUtil
Imports System.Text
Imports SoldaZa.Data
Imports DocuProCommon.Criteria
Imports System.Security.Cryptography
Imports SoldaZa.DAL
Imports DocuProCommon.Access
Imports DocuProCommon.AppExceptions
Imports DocuProCommon.POCO
Imports MoreLinq

Namespace Migrations
''' <summary>
''' Migrations configuration for DocuProDataContext. Its Seed override runs after pending migrations
''' are applied, so every block in it must tolerate running again on a database it has already
''' seeded.
''' </summary>
Public NotInheritable Class Configuration
    Inherits DbMigrationsConfiguration(Of DocuProDataContext)

    ''' <summary>
    ''' Shared by _DecryptString and _EncryptString, so export profile passwords are unwrapped and
    ''' rewrapped with one key. The option passwords further down are encrypted with a different
    ''' literal key.
    ''' </summary>
    Private Const encryption_key As String = "<EXPORT_PROFILE_ENCRYPTION_KEY>"

    ''' <summary>
    ''' Turns off automatic migrations, so schema changes come only from explicit migration classes.
    ''' </summary>
    Public Sub New()
        AutomaticMigrationsEnabled = False
        ' This flag only matters when automatic migrations run. Keeping it False means that
        ' turning them on later would still refuse changes that drop data.
        AutomaticMigrationDataLossAllowed = False
    End Sub

    ''' <summary>
    ''' Reads the two options that steer the state-specific branches once at the start, then runs
    ''' each block in sequence. Blocks that write with raw SQL or through the DALs commit
    ''' immediately. Entity changes become durable only at the SaveChanges calls, several of which
    ''' sit inside conditional blocks.
    ''' </summary>
    Protected Overrides Sub Seed(context As DocuProDataContext)

        ' The DALs get the connection string rather than the context, so they do not share this
        ' context's change tracker. Anything they must read has to be saved first, and what they
        ' write is not undone by discarding context changes.
        Dim optionsDal As New OptionsDal(context.Database.Connection.ConnectionString)
        Dim customerDal As New CustomerDal(context.Database.Connection.ConnectionString)

        ' Kept as a string. Every numeric use below first checks IsNumeric, so an empty or
        ' non-numeric value simply skips the license-type branches instead of failing in CDbl or
        ' CInt.
        Dim license_control_type As String = optionsDal.GetOptionValue(New OptionCriteria("license_control_type"))
        ' Compared case-insensitively against "wy", "WY" and "MO" below. Because state.Equals is
        ' called directly on it, the office_state option must yield a string for those comparisons
        ' to run.
        Dim state As String = optionsDal.GetOptionValue(New OptionCriteria("office_state"))

        'CAPS_LOCK_ON
        Dim caps_entity = (From optionEntity In context.OptionEntities
                           Where optionEntity.OptionKey = "caps_lock_on"
                           Select optionEntity).SingleOrDefault
        ' Migrates the old caps_lock_on switch into the per-area uppercase options.
        ' SingleOrDefault expects at most one row with this key and throws if several exist.
        If Not caps_entity Is Nothing Then
            ' Both "yes" and "true" count in any letter case. Any other value, such as "no", skips
            ' the updates, but the old key is still removed below, so the per-area options keep
            ' their current values.
            If caps_entity.OptionValue.Equals("yes", StringComparison.OrdinalIgnoreCase) OrElse caps_entity.OptionValue.Equals("true", StringComparison.OrdinalIgnoreCase) Then

                'SET UPPCASE OPTIONS
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_documents'")
                ' Each UPDATE runs immediately against the Options table and only touches rows
                ' that already exist; a missing uppercase key is not created.
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_receipts'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_ml'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_titles'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_torrens'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_erec'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_instrumenttype'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_customers'")
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE OptionKey = 'uppercase_citysubdivision'")
                ' SQL Server equality already ignores trailing spaces, so LTRIM additionally lets
                ' this key match when it is stored with leading spaces.
                context.Database.ExecuteSqlCommand("UPDATE [dbo].[Options] SET [OptionValue] = 'True' WHERE LTRIM(OptionKey) = 'uppercase_partylookup'")
            End If
            ' Removing caps_lock_on after the updates makes this a one-time conversion: on the
            ' next run SingleOrDefault returns Nothing and the whole block is skipped.
            context.OptionEntities.Remove(caps_entity)
            context.SaveChanges()
        End If

        'SOURCES AND RETURN METHODS
        If Not context.SourceEntities.Any AndAlso Not context.ReturnMethodEntities.Any Then
            'Insert default return methods
            _InsertDefaultReturnMethods(context)

            'Insert default sources
            _InsertDefaultSources(context)

            'Insert default source/return method matches
            _InsertDefaultSourceReturnMethods(context)

            'UPDATE CUSTOMERS SOURCE TYPES 
            _UpdateCustomerSourceAndReturnMethods(context)
        End If

        'MARRIAGE EXPORT FIELDS
        If IsNumeric(license_control_type) Then
            ' CDbl accepts forms such as "5" and "5.0" alike, so both select this branch. The
            ' IsNumeric test above protects the conversion.
            If CDbl(license_control_type) = 5 Then

                ' Each statement below is an upsert keyed on the Race text. A missing race is
                ' inserted as active with its export value; an existing row only has ExportValue
                ' rewritten, plus AdditionalRace where the insert would set it to 1. For example,
                ' an existing CHINESE row with ExportValue 0 becomes 4 and keeps its Active flag.
                If state.Equals("wy", StringComparison.OrdinalIgnoreCase) Then
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'WHITE') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('WHITE', 1, 17, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 17 WHERE Race = 'WHITE'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'BLACK OR AFRICAN AMERICAN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('BLACK OR AFRICAN AMERICAN', 1, 3, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 3 WHERE Race = 'BLACK OR AFRICAN AMERICAN'END ")
                    ' Here AdditionalRace is forced to 1 on both the insert and the update path.
                    ' For rows such as WHITE the update leaves AdditionalRace alone and only the
                    ' insert writes 0.
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'AMERICAN INDIAN OR ALASKA NATIVE') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('AMERICAN INDIAN OR ALASKA NATIVE', 1, 1, 1) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 1, AdditionalRace = 1 WHERE Race = 'AMERICAN INDIAN OR ALASKA NATIVE'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'ASIAN INDIAN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue,  AdditionalRace) VALUES('ASIAN INDIAN', 1, 2, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 2 WHERE Race = 'ASIAN INDIAN'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'CHINESE') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('CHINESE', 1, 4, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 4 WHERE Race = 'CHINESE'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'FILIPINO') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('FILIPINO', 1, 5, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 5 WHERE Race = 'FILIPINO'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'JAPANESE') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('JAPANESE', 1, 7, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 7 WHERE Race = 'JAPANESE'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'KOREAN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('KOREAN', 1, 8, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 8 WHERE Race = 'KOREAN'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'VIETNAMESE') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('VIETNAMESE', 1, 16, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 16 WHERE Race = 'VIETNAMESE'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'OTHER ASIAN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('OTHER ASIAN', 1, 11, 1) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 11, AdditionalRace = 1 WHERE Race = 'OTHER ASIAN'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'NATIVE HAWAIIAN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('NATIVE HAWAIIAN', 1, 9, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 9 WHERE Race = 'NATIVE HAWAIIAN'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'GUAMANIAN OR CHAMORRO') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('GUAMANIAN OR CHAMORRO', 1, 6, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 6 WHERE Race = 'GUAMANIAN OR CHAMORRO'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'SAMOAN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('SAMOAN', 1, 13, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 13 WHERE Race = 'SAMOAN'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'OTHER PACIFIC ISLANDER') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('OTHER PACIFIC ISLANDER', 1, 12, 1) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 12, AdditionalRace = 1 WHERE Race = 'OTHER PACIFIC ISLANDER'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'OTHER') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('OTHER', 1, 10, 1) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 10, AdditionalRace = 1 WHERE Race = 'OTHER'END ")
                    context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'UNKNOWN') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace) VALUES('UNKNOWN', 1, 14, 0) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 14 WHERE Race = 'UNKNOWN'END ")

                    ' Inserts two marriage field rows with explicit IDs inside an IDENTITY_INSERT
                    ' window, but only when LicenseNotesExport is absent. The existence test
                    ' covers that ID alone, so both rows are expected to be added together. The
                    ' returned row count is positive only when the inserts ran.
                    Dim fieldAddno As Integer = context.Database.ExecuteSqlCommand("IF Not EXISTS (SELECT MarriageFieldID FROM MarriageFields WHERE MarriageFieldID = " & CInt(MarriageFields.LicenseNotesExport) & ") BEGIN SET IDENTITY_INSERT MarriageFields ON; INSERT INTO MarriageFields (MarriageFieldID, Description) Values (" & CInt(MarriageFields.LicenseNotesExport) & ", 'License Notes');INSERT INTO MarriageFields (MarriageFieldID, Description) Values (" & CInt(MarriageFields.PartyBirthplaceForeignState) & ", 'Party Birthplace Foreign State');SET IDENTITY_INSERT MarriageFields OFF; END")
                    ' Gating on the insert count ties the Wyoming field setup to the same run that
                    ' created the new fields, so the reorder and requirement updates below are not
                    ' reapplied on later runs.
                    If fieldAddno > 0 Then
                        ' Adds five Wyoming state-field rows when the notes field is not yet
                        ' linked to Wyoming. The VALUES lists are positional, so they must match
                        ' the MarriageStateFields column order exactly.
                        context.Database.ExecuteSqlCommand("IF Not EXISTS (SELECT MarriageFieldID FROM MarriageStateFields WHERE MarriageStateID = " & CInt(MarriageStates.Wyoming) & " AND MarriageFieldID = " & CInt(MarriageFields.LicenseNotesExport) & ") BEGIN INSERT INTO MarriageStateFields VALUES (" & CInt(MarriageStates.Wyoming) & ", " & CInt(MarriageFields.LicenseNotesExport) & ", " & CInt(MarriageFieldTypes.notes) & ", 'State Export Notes', 0, 1, 0, 1, 7); INSERT INTO MarriageStateFields VALUES (" & CInt(MarriageStates.Wyoming) & ", " & CInt(MarriageFields.PartyNameSuffix) & ", " & CInt(MarriageFieldTypes.dropdown) & ", 'Suffix', 0, 1, 0, 1, 13); INSERT INTO MarriageStateFields VALUES (" & CInt(MarriageStates.Wyoming) & ", " & CInt(MarriageFields.PartyPhoneNumber) & ", " & CInt(MarriageFieldTypes.dropdown) & ", 'Phone Number', 0, 1, 0, 1, 65); INSERT INTO MarriageStateFields VALUES (" & CInt(MarriageStates.Wyoming) & ", " & CInt(MarriageFields.PartySex) & ", " & CInt(MarriageFieldTypes.dropdown) & ", 'Sex', 0, 1, 0, 1, 75); INSERT INTO MarriageStateFields VALUES (" & CInt(MarriageStates.Wyoming) & ", " & CInt(MarriageFields.PartyRace) & ", " & CInt(MarriageFieldTypes.multiplechoice) & ", 'Race', 0, 1, 0, 1, 10); END")

                        ' Relabels and moves three fields already configured for Wyoming so they
                        ' sit among the rows just inserted.
                        context.Database.ExecuteSqlCommand("UPDATE MarriageStateFields SET SortOrder = 14, FieldLabel = 'Maiden Name' WHERE MarriageStateID = " & CInt(MarriageStates.Wyoming) & " AND MarriageFieldId = " & CInt(MarriageFields.PartyMaidenName) & "; UPDATE MarriageStateFields SET SortOrder = 15, FieldLabel = 'Birthplace' WHERE MarriageStateID = " & CInt(MarriageStates.Wyoming) & " AND MarriageFieldId = " & CInt(MarriageFields.PartyBirthplace) & "; UPDATE MarriageStateFields SET SortOrder = 70 WHERE MarriageStateID = " & CInt(MarriageStates.Wyoming) & " AND MarriageFieldId = " & CInt(MarriageFields.SubmitterLastSearchedName) & "; ")

                        'Set requirement flags
                        Dim fieldNoReqString As String = String.Format("{0},{1},{2}", CInt(MarriageFields.PartyMaidenName), CInt(MarriageFields.PartyRace), CInt(MarriageFields.WitnessName))
                        ' Splits every Wyoming field into two groups using the comma list built
                        ' above. Fields outside the list become required for both processing and
                        ' recording with no warning; PartyMaidenName, PartyRace and WitnessName
                        ' become warn-only. For example, the PartySex row inserted above ends up
                        ' required.
                        context.Database.ExecuteSqlCommand("UPDATE MarriageStateFields SET WarnProcess = 0, RequireProcess = 1, WarnRecord=0, RequireRecord = 1 WHERE MarriageStateID = " & CInt(MarriageStates.Wyoming) & " AND MarriageFieldID Not IN (" & fieldNoReqString & "); UPDATE MarriageStateFields SET WarnProcess = 1, RequireProcess = 0, WarnRecord=1, RequireRecord = 0 WHERE MarriageStateID = " & CInt(MarriageStates.Wyoming) & " AND MarriageFieldID IN (" & fieldNoReqString & "); ")
                    End If

                    'Run marriage race sort
                    context.Database.ExecuteSqlCommand("if not exists (SELECT RaceID from MarriageRaces WHERE SortOrder <> 0) BEGIN UPDATE MarriageRaces SET SortOrder = 1 WHERE Race = 'WHITE' UPDATE MarriageRaces SET SortOrder = 4 WHERE Race = 'BLACK Or AFRICAN AMERICAN' UPDATE MarriageRaces SET SortOrder = 8 WHERE Race = 'AMERICAN INDIAN OR ALASKA NATIVE' UPDATE MarriageRaces SET SortOrder = 12 WHERE Race = 'ASIAN INDIAN' UPDATE MarriageRaces SET SortOrder = 16 WHERE Race = 'CHINESE' UPDATE MarriageRaces SET SortOrder = 20 WHERE Race = 'FILIPINO' UPDATE MarriageRaces SET SortOrder = 24 WHERE Race = 'JAPANESE' UPDATE MarriageRaces SET SortOrder = 28 WHERE Race = 'KOREAN' UPDATE MarriageRaces SET SortOrder = 32 WHERE Race = 'VIETNAMESE' UPDATE MarriageRaces SET SortOrder = 36 WHERE Race = 'OTHER ASIAN' UPDATE MarriageRaces SET SortOrder = 40 WHERE Race = 'NATIVE HAWAIIAN' UPDATE MarriageRaces SET SortOrder = 44 WHERE Race = 'GUAMANIAN OR CHAMORRO' UPDATE MarriageRaces SET SortOrder = 48 WHERE Race = 'SAMOAN' UPDATE MarriageRaces SET SortOrder = 52 WHERE Race = 'OTHER PACIFIC ISLANDER' UPDATE MarriageRaces SET SortOrder = 56 WHERE Race = 'OTHER' UPDATE MarriageRaces SET SortOrder = 60 WHERE Race = 'UNKNOWN' END")

                    ' The sort batch just before this runs only while every race still has
                    ' SortOrder 0. It spaces the standard races 1, 4, 8 up to 60 for UNKNOWN, and
                    ' this extra race is placed at 75, after them. Unlike the others, this upsert
                    ' also writes SortOrder on an existing row.
                    If state.Equals("wy", StringComparison.OrdinalIgnoreCase) Then
                        context.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT RaceID FROM MarriageRaces WHERE Race = 'PREFER NOT TO ANSWER') BEGIN INSERT INTO MarriageRaces (Race, Active, ExportValue, AdditionalRace, SortOrder) VALUES('PREFER NOT TO ANSWER', 1, 18, 0, 75) END ELSE BEGIN UPDATE MarriageRaces SET ExportValue = 18, SortOrder = 75 WHERE Race = 'PREFER NOT TO ANSWER'END ")
                    End If

                    'TITLES FTP SETTINGS
                    If state.Equals("WY", StringComparison.OrdinalIgnoreCase) Then
                        ' These plain UPDATEs overwrite the Titles FTP options on every seed run
                        ' for Wyoming offices, so a locally edited value is replaced each time. A
                        ' key with no option row is not created.
                        context.Database.ExecuteSqlCommand("UPDATE OPTIONS SET OptionValue = 'titles-filestore.example' WHERE OptionKey = 'TitlesFTPServer'")
                        context.Database.ExecuteSqlCommand("UPDATE OPTIONS SET OptionValue = '' WHERE OptionKey = 'TitlesFTPDirectory'")
                        context.Database.ExecuteSqlCommand("UPDATE OPTIONS SET OptionValue = 'titles_ftp_user' WHERE OptionKey = 'TitlesFTPUsername'")
                        context.Database.ExecuteSqlCommand("UPDATE OPTIONS SET OptionValue = '<TITLES_FTP_PASSWORD>' WHERE OptionKey = 'TitlesFTPPassword'")
                    End If
                End If
            End If
        End If

        'MENU ITEMS
        Dim menuItemTypeValues As Array = [Enum].GetValues(GetType(MenuItemTypes))
        ' Mirrors the MenuItemTypes enum into its table. AddOrUpdate matches on MenuItemTypeID, so
        ' a new member is inserted and a changed description overwrites the stored one. A member
        ' removed from the enum leaves its old row in place.
        For Each menuItemType As MenuItemTypes In menuItemTypeValues
            context.MenuItemTypeEntities.AddOrUpdate(Function(menuItemTypeEntity) menuItemTypeEntity.MenuItemTypeID, New MenuItemTypeEntity With {.MenuItemTypeID = CInt(menuItemType), .Description = EnumHelpers.GetEnumDescription(menuItemType)})
        Next

        ' Menu item IDs are the MenuItems enum values themselves, which is why explicit identity
        ' values are enabled before the loop.
        Dim menuItemValues As Array = [Enum].GetValues(GetType(MenuItems))
        context.Database.ExecuteSqlCommand("SET IDENTITY_INSERT dbo.MenuItems ON")
        ' Saves the menu item types first so the type rows exist before menu items that point at
        ' them are written.
        context.SaveChanges()
        For Each menuItem As MenuItems In menuItemValues
            ' Starts each row with an empty LinkURL; the helpers then fill in the type, security
            ' key, module key, office state and lookup text.
            Dim menuItemEntity As New MenuItemEntity With {.LinkURL = String.Empty}
            ' The type is derived from the enum member's name, not from any stored value.
            _SetMenuItemType(menuItemEntity, menuItem)
            menuItemEntity.DisplayText = EnumHelpers.GetEnumDescription(menuItem)
            menuItemEntity.MenuItemID = menuItem
            _SetMenuItemExtendedProperties(menuItemEntity, menuItem)
            ' AddOrUpdate keyed on MenuItemID rewrites every column set here on each run, so
            ' manual edits to display text, type or security key in the table do not survive a
            ' seed.
            context.MenuItemEntities.AddOrUpdate(Function(entity) entity.MenuItemID, menuItemEntity)
        Next
        context.Database.ExecuteSqlCommand("SET IDENTITY_INSERT dbo.MenuItems OFF")
        context.SaveChanges()

        'WITNESS MARRIAGE FIELD
        context.MarriageFieldEntities.AddOrUpdate(
            Function(fieldEntity) fieldEntity.MarriageFieldId,
            New MarriageFieldEntity With {.MarriageFieldId = MarriageFields.Witness, .Description = "Witness"}
        )

        ' Copies the enum value into an Integer so the query below compares MarriageFieldTypeID
        ' against a plain number.
        Dim witnessNameFieldType As Integer = MarriageFieldTypes.witness

        'SET REQUIRE WITNESS FOR EXISTING STATE FIELD COMBINATIONS
        Dim existingStateFields = (From msfe As MarriageStateFieldEntity In context.MarriageStateFieldEntities
                                   Where msfe.MarriageFieldTypeID = witnessNameFieldType
                                   Select msfe.MarriageStateID).Distinct.ToList
        ' Every state that has at least one field of the witness type gets a Witness field row.
        ' For example, a state with a witness-name field receives a (state, Witness) row labelled
        ' "Require Witness" with SortOrder 10.
        For Each existingStateItem In existingStateFields
            ' The anonymous-type identifier makes AddOrUpdate match on the state and field pair.
            ' An existing pair is overwritten, so its four warn and require flags are reset to
            ' False on every run.
            context.MarriageStateFieldEntities.AddOrUpdate(Function(item) New With {item.MarriageStateID, item.MarriageFieldID}, New MarriageStateFieldEntity With {.MarriageFieldID = MarriageFields.Witness, .MarriageStateID = existingStateItem, .MarriageFieldTypeID = MarriageFieldTypes.witness, .FieldLabel = "Require Witness", .WarnProcess = False, .WarnRecord = False, .RequireProcess = False, .RequireRecord = False, .SortOrder = 10})
        Next

#Region "REPORT DEFINITIONS"

        ' Report layout seeding applies only to Wyoming offices.
        If state.Equals("WY", StringComparison.OrdinalIgnoreCase) Then

            'TITLES DEFINITIONS
            'NEW TITLES DEFINITION
            Dim newTitleDefinition As ReportDefinitionEntity = context.ReportDefinitionEntities.SingleOrDefault(Function(item) item.Name = "8_5x11_Title")
            ' Rebuilds the title certificate only when it is missing or its layout is blank. An
            ' existing definition with a non-empty layout, including a customised one, is left
            ' untouched.
            If newTitleDefinition Is Nothing OrElse String.IsNullOrWhiteSpace(newTitleDefinition.LayoutData) Then

                ' Reusing the found entity keeps its key, so AddOrUpdate updates that row instead
                ' of inserting a second definition with the same name.
                If newTitleDefinition Is Nothing Then newTitleDefinition = New ReportDefinitionEntity
                newTitleDefinition.Name = "8_5x11_Title"
                newTitleDefinition.Description = "8 1/2 x 11 Title Certificate"
                newTitleDefinition.LayoutData = My.Resources.UpdatedWyomingTitle
                newTitleDefinition.ReportType = ReportTypes.titlecertificate
                ' With no identifier expression, AddOrUpdate matches on the entity key. A new
                ' entity still has key 0 and is inserted.
                context.ReportDefinitionEntities.AddOrUpdate(newTitleDefinition)
                ' Saving here makes the database assign ReportDefinitionId before it is used as
                ' the subreport's parent ID below.
                context.SaveChanges()

                'ADD TITLE LIEN SUBREPORT
                Dim lienSubReportDefinition As ReportSubDefinitionEntity = context.ReportSubDefinitionEntities.SingleOrDefault(Function(item) item.Name = "Liens" And item.ReportDefinitionID = newTitleDefinition.ReportDefinitionId)
                ' The lien subreport is looked up by name under this definition. Its layout is
                ' always replaced here, because this point is reached only when the parent layout
                ' was rebuilt.
                If lienSubReportDefinition Is Nothing Then lienSubReportDefinition = New ReportSubDefinitionEntity
                lienSubReportDefinition.Name = "Liens"
                lienSubReportDefinition.ReportDefinitionID = newTitleDefinition.ReportDefinitionId
                lienSubReportDefinition.LayoutData = My.Resources.UpdatedTitleLien
                context.ReportSubDefinitionEntities.AddOrUpdate(lienSubReportDefinition)
                ' Persists the subreport in the same pass, so the definition and its lien layout
                ' are updated together.
                context.SaveChanges()

            End If
        End If

#End Region

        'SET NAME - The following is only here to support current in use INFO installations, during the time interval between adding
        ' this code and the roll out update.
        Dim customerSelectionNameDefined As Boolean = context.CustomerEntities.Any(Function(customer) customer.SelectionName <> String.Empty AndAlso customer.SelectionName IsNot Nothing)
        ' Backfill runs only when no customer has a non-empty SelectionName. Each customer gets
        ' its Name, or "Name (Id)" when IsCustomerNameUsed reports the name as used. For example,
        ' if it returns True for two customers named SMITH with IDs 4 and 9, they become "SMITH
        ' (4)" and "SMITH (9)".
        If Not customerSelectionNameDefined Then
            For Each customer In context.CustomerEntities
                Dim customerSelectionName As String = customer.Name
                ' The DAL reads saved data through its own connection string, so its answer
                ' depends on the stored Name values, not on SelectionName values assigned earlier
                ' in this loop.
                If customerDal.IsCustomerNameUsed(customer.Name, customer.CustomerId) Then
                    customerSelectionName = String.Format("{0} ({1})", customer.Name, customer.CustomerId)
                End If
                customer.SelectionName = customerSelectionName
            Next
            ' A single save writes all the selection names, so a failure part way through the loop
            ' leaves none of them stored.
            context.SaveChanges()
        End If

        'Add Marital Status Data
        For Each m As MaritalStatus In [Enum].GetValues(GetType(MaritalStatus))
            ' Mirrors the MaritalStatus enum: the ID is the enum value and the text comes from
            ' EnumHelpers.GetEnumDescription. AddOrUpdate with no identifier expression matches on
            ' the entity key, so stored descriptions follow the enum.
            Dim person As New MaritalStatusEntity With {.MaritalStatusID = m, .Status = EnumHelpers.GetEnumDescription(m)}
            context.MaritalStatusEntities.AddOrUpdate(person)
        Next
        context.SaveChanges()

        'Add Sync Process Data
        For Each s As SyncProcesses In [Enum].GetValues(GetType(SyncProcesses))
            ' The three sync lookup tables are rebuilt from their enums in the same key-matched
            ' way and share one SaveChanges afterwards.
            Dim process As New SyncProcessEntity With {.ProcessID = s, .Name = EnumHelpers.GetEnumDescription(s)}
            context.SyncProcessesEntities.AddOrUpdate(process)
        Next
        For Each s As SyncItemTypes In [Enum].GetValues(GetType(SyncItemTypes))
            Dim itemType As New SyncItemTypeEntity With {.TypeID = s, .TypeName = EnumHelpers.GetEnumDescription(s)}
            context.SyncItemTypesEntities.AddOrUpdate(itemType)
        Next
        For Each s As SyncActions In [Enum].GetValues(GetType(SyncActions))
            Dim action As New SyncActionEntity With {.ActionID = s, .ActionDescription = EnumHelpers.GetEnumDescription(s)}
            context.SyncActionsEntities.AddOrUpdate(action)
        Next
        context.SaveChanges()

        'Convert export profile passwords to encrypted.
        Dim profiles As List(Of ExportProfileEntity) = Nothing
        ' Phase one of the export password conversion runs while the Export_Profiles_Encrypted
        ' marker is blank. It peels off as many encryption layers as each stored password has,
        ' leaving plain text for phase two to encrypt exactly once.
        Dim id As String = optionsDal.GetOptionValue(New OptionCriteria("Export_Profiles_Encrypted"))
        If String.IsNullOrWhiteSpace(id) Then
            ' In SQL, Password <> '' is not true for NULL, so both empty and null passwords are
            ' left out of the list.
            profiles = (From item In context.ExportProfileEntities
                        Where item.Password <> "").ToList
            For Each profile In profiles
                Dim failToDecrypt As Boolean = False
                If Not String.IsNullOrWhiteSpace(profile.Password) Then
                    ' Repeats decryption until Decrypt throws or the result is blank. For example,
                    ' a password encrypted twice decrypts to once-encrypted text, then to plain
                    ' text. The third attempt fails and the loop ends with the plain text kept.
                    While Not failToDecrypt
                        Try
                            Dim decrypted As String = _DecryptString(profile.Password)
                            profile.Password = decrypted
                            ' A blank result is routed into the same catch branch as a decryption
                            ' failure, so one exit path ends the loop and saves.
                            If String.IsNullOrWhiteSpace(profile.Password) Then
                                Throw New Exception("cannot further decrypt an exmpty string")
                            End If
                        Catch ex As Exception
                            failToDecrypt = True
                            ' The save happens inside the catch, once per profile when its loop
                            ' ends, and stores the last value that was assigned to the password.
                            context.SaveChanges()
                        End Try
                    End While
                End If
            Next
        End If

        ' The marker is read again because phase one does not set it. A blank or "false" value
        ' leads to a single encryption pass.
        id = optionsDal.GetOptionValue(New OptionCriteria("Export_Profiles_Encrypted"))
        If String.IsNullOrWhiteSpace(id) OrElse id.Equals("false", StringComparison.OrdinalIgnoreCase) Then
            ' When phase one ran, its list already holds the decrypted passwords. When the marker
            ' said "false", phase one was skipped and the stored passwords are loaded here as they
            ' are.
            If profiles Is Nothing Then
                profiles = (From item In context.ExportProfileEntities
                            Where item.Password <> "").ToList
            End If
            For Each profile As ExportProfileEntity In profiles
                If Not profile.Password Is Nothing Then
                    ' Each non-null password gets exactly one encryption layer with the shared
                    ' key.
                    profile.Password = _EncryptString(profile.Password)
                End If
            Next
            context.SaveChanges()
            ' A blank marker is treated as a missing option row, so it is added. The "false" case
            ' updates the existing row. In both cases the marker ends as "True", which stops both
            ' phases on later runs.
            If String.IsNullOrWhiteSpace(id) Then
                'Export_Profiles_Encrypted never existed. Add it.
                optionsDal.AddOption(New OptionCriteria With {.OptionKey = "Export_Profiles_Encrypted", .OptionValue = "True"})
            Else
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "Export_Profiles_Encrypted", .OptionValue = "True"})
            End If
        End If

        ' Default genders are added only when the table is empty, so edited or extra gender rows
        ' are never replaced. The Non-Binary option with export value X is added only when
        ' license_control_type is 1.
        If Not context.MarriageGenderEntities.Any Then
            'Add standard gender options if neccessary.
            Dim mge As New MarriageGenderEntity With {.DisplayText = "Male", .ExportValue = "M"}
            context.MarriageGenderEntities.AddOrUpdate(mge)
            mge = New MarriageGenderEntity With {.DisplayText = "Female", .ExportValue = "F"}
            context.MarriageGenderEntities.AddOrUpdate(mge)
            If IsNumeric(license_control_type) AndAlso CInt(license_control_type) = 1 Then
                mge = New MarriageGenderEntity With {.DisplayText = "Non-Binary", .ExportValue = "X"}
                context.MarriageGenderEntities.AddOrUpdate(mge)
            End If
            context.SaveChanges()
        End If

#Region "2.19.352 seeding"

        ' Adds the default workflow task option when none exists.
        _Do2019352Seeding(context)

#End Region

#Region "2.19.134 seeding"

        'If is MO, populate license export date if necessary
        If IsNumeric(license_control_type) AndAlso CInt(license_control_type) = 2 AndAlso state.Equals("MO", StringComparison.OrdinalIgnoreCase) Then
            ' The marriage_export_date_updated marker has three states. When it is missing, the
            ' export date is set to now and the marker is added. When it is "false", both are set.
            ' When it is any other non-blank value, such as "True", nothing changes.
            Dim oldValue As String = optionsDal.GetOptionValue(New OptionCriteria("marriage_export_date_updated"))
            If String.IsNullOrWhiteSpace(oldValue) Then
                'It doesn't exist, add and set equal the document export date (which will be the current datetime)
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "license_export_date", .OptionValue = Now.ToString()})
                optionsDal.AddOption(New OptionCriteria With {.OptionKey = "marriage_export_date_updated", .OptionValue = "True"})
            ElseIf oldValue.Equals("false", StringComparison.OrdinalIgnoreCase) Then
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "license_export_date", .OptionValue = Now.ToString()})
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "marriage_export_date_updated", .OptionValue = "True"})
            End If

            'Insert the default marriage export email option if is MO and missing.
            Dim marriageEmailOptionExists As Boolean = optionsDal.DoesOptionExist(New OptionCriteria("default_marriage_export_email"))
            Dim marriageDefaultMarriageEmail As String = optionsDal.GetOptionValue(New OptionCriteria("default_marriage_export_email"))
            If Not marriageEmailOptionExists Then
                optionsDal.AddOption(New OptionCriteria With {.OptionKey = "default_marriage_export_email", .OptionValue = "marriage.exports@records.example"})
            ElseIf String.IsNullOrWhiteSpace(marriageDefaultMarriageEmail) Then
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "default_marriage_export_email", .OptionValue = "marriage.exports@records.example"})
            End If

        End If

        'Add absent of gender options if necessary.
        If IsNumeric(license_control_type) AndAlso CInt(license_control_type) = 2 AndAlso state.Equals("MO", StringComparison.OrdinalIgnoreCase) Then
            ' Reuses an existing row whose export value is "&", so the "Not Stated" option is not
            ' duplicated. SingleOrDefault throws if more than one gender row has that value.
            Dim gender As MarriageGenderEntity = (From item As MarriageGenderEntity In context.MarriageGenderEntities
                                                  Where item.ExportValue = "&"
                                                  Select item).SingleOrDefault
            If gender Is Nothing Then
                gender = New MarriageGenderEntity With {.DisplayText = "Not Stated", .ExportValue = "&"}
            End If
            ' A row found above is already tracked; a new one is inserted when the context is
            ' saved below.
            context.MarriageGenderEntities.AddOrUpdate(gender)
        End If

        'Add missing is export suffix
        context.Database.ExecuteSqlCommand("IF Not EXISTS (SELECT MarriageFieldID FROM MarriageStateFields WHERE MarriageStateID = " & CInt(MarriageStates.MO) & " AND MarriageFieldID = " & CInt(MarriageFields.PartyNameSuffix) & ") BEGIN INSERT INTO MarriageStateFields VALUES (" & CInt(MarriageStates.MO) & ", " & CInt(MarriageFields.PartyNameSuffix) & ", " & CInt(MarriageFieldTypes.dropdown) & ", 'Suffix', 0, 0, 0, 0, 13); END")

        ' Saves the Missouri gender row. The Missouri suffix insert just above is raw SQL, so it
        ' has already been written; it runs for every office, not only Missouri ones, because it
        ' sits outside the state check.
        context.SaveChanges()

#End Region

        'Update the option key audit exclusions
        Dim doc As XElement = XElement.Parse(My.Resources.OptionKeyAuditExclusions)
        Dim excludedOptions As List(Of StringBooleanContainer) = (From rec As XElement In doc.Descendants("record")
                                                                  Select New StringBooleanContainer With {.StringValue = rec.Element("OptionKey").Value, .BooleanValue = Convert.ToBoolean(rec.Element("Exclude").Value)}
                                                                  ).ToList

        For Each excludedOption In excludedOptions
            Dim ee As ExcludedOptionEntity
            ' The keys are compared after ToLower, so stored keys that differ only in letter case
            ' count as one. SingleOrDefault throws if several such rows exist.
            ee = (From eoe In context.ExcludedOptionEntities
                  Where eoe.ExcludedOptionKey.ToLower = excludedOption.StringValue.ToLower
                  Select eoe).SingleOrDefault

            ' Adds an exclusion row only when it is missing and flagged True, and removes an
            ' existing one flagged False. Keys that do not appear in the resource are left as they
            ' are.
            If ee Is Nothing AndAlso excludedOption.BooleanValue = True Then
                ee = New ExcludedOptionEntity With {.ExcludedOptionKey = excludedOption.StringValue}
                context.ExcludedOptionEntities.Add(ee)
            ElseIf Not ee Is Nothing AndAlso excludedOption.BooleanValue = False Then
                context.ExcludedOptionEntities.Remove(ee)
            End If
        Next

        ' One-time encryption of option values whose keys are named in the EncryptedOptions enum,
        ' guarded by the option_passwords_encrypted marker in the same way as the export profile
        ' conversion.
        Dim option_passwords_encrypted As String = optionsDal.GetOptionValue(New OptionCriteria("option_passwords_encrypted"))
        If String.IsNullOrWhiteSpace(option_passwords_encrypted) OrElse option_passwords_encrypted.Equals("false", StringComparison.OrdinalIgnoreCase) Then
            Dim sec As New Security
            Dim ol As New List(Of OptionEntity)
            ' GetNames returns the enum member names, so an option is encrypted only when its key
            ' equals a member name, ignoring letter case.
            Dim encrypt_ids As String() = [Enum].GetNames(GetType(EncryptedOptions))
            For i As Integer = 0 To encrypt_ids.Length - 1
                Dim eid As String = encrypt_ids(i)
                ' Every row whose key matches is collected, so duplicate keys are all encrypted.
                ol.AddRange((From o As OptionEntity In context.OptionEntities
                             Where o.OptionKey.ToLower = eid.ToLower
                             Select o))
            Next
            For Each opt In ol
                ' The value is encoded as UTF-8, then Base64, and only then encrypted. For
                ' example, "abc" becomes the bytes 61 62 63, then "YWJj", which is what Encrypt
                ' receives. UTF8.GetBytes throws on Nothing, so each matched option needs a value.
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(opt.OptionValue)
                Dim b64str As String = Convert.ToBase64String(bytes)
                Dim encrypted As String = sec.Encrypt(b64str, "<OPTION_ENCRYPTION_KEY>")
                opt.OptionValue = encrypted
            Next
            ' As with the export marker, a blank value means the option row is added and "false"
            ' means it is updated; the save below stores the encrypted values.
            If String.IsNullOrWhiteSpace(option_passwords_encrypted) Then
                optionsDal.AddOption(New OptionCriteria With {.OptionKey = "option_passwords_encrypted", .OptionValue = "True"})
            Else
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "option_passwords_encrypted", .OptionValue = "True"})
            End If
            context.SaveChanges()
        End If

#Region "SORTORDER POPULATION"

        ' One-time backfill of assessor number sort positions, guarded by the
        ' assessor_sort_populated marker.
        Dim assessorNumberSortOptionValue As String = optionsDal.GetOptionValue(New OptionCriteria("assessor_sort_populated"))
        If String.IsNullOrWhiteSpace(assessorNumberSortOptionValue) OrElse assessorNumberSortOptionValue.Equals("false", StringComparison.OrdinalIgnoreCase) Then

            'LOOP IDs
            Dim numberGroups As IQueryable(Of IEnumerable(Of AssessorNumberEntity)) = From assessorNumber In context.AssessorNumberEntities
                                                                                      Group assessorNumber By docID = assessorNumber.DocumentId Into numberGroup = Group
                                                                                      Select numberGroup
            'LOOP NUMBER GROUPS BY ID
            For Each numberGroup In numberGroups
                ' The counter restarts at 1 for each document.
                Dim sortCounter As Integer = 1
                For Each assessorNumber In numberGroup
                    ' Only rows whose Sort is still 0 are given a number; rows that already have
                    ' one keep it.
                    If assessorNumber.Sort = 0 Then
                        assessorNumber.Sort = sortCounter
                    End If
                    ' The counter advances for every row, numbered or not, so a new number equals
                    ' the row's position in its group. For example, sorts 0, 2, 0 become 1, 2, 3,
                    ' and sorts 5, 0 become 5, 2.
                    sortCounter += 1
                Next
            Next

            'SET OPTION
            If String.IsNullOrWhiteSpace(assessorNumberSortOptionValue) Then
                ' A blank marker means the option row is added; "false" means it is updated.
                ' Either way it ends as "True".
                optionsDal.AddOption(New OptionCriteria With {.OptionKey = "assessor_sort_populated", .OptionValue = "True"})
            Else
                optionsDal.SetOption(New OptionCriteria With {.OptionKey = "assessor_sort_populated", .OptionValue = "True"})
            End If
            context.SaveChanges()

        End If

#End Region

    End Sub

    ''' <summary>
    ''' Adds a single workflow task option, and only when the table has no rows at all, so it runs
    ''' on the first seed against an empty table and never again.
    ''' </summary>
    Private Sub _Do2019352Seeding(context As DocuProDataContext)
        If Not context.WorkflowTaskOptionEntities.Any Then
            Dim wfto As New WorkflowTaskOptionEntity
            wfto.OptionName = "Automatically Display Submitter Notes"
            context.WorkflowTaskOptionEntities.Add(wfto)
            context.SaveChanges()
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string for blank input without calling Decrypt. Otherwise it decrypts with
    ''' the shared key and drops every control character, so "a" + Tab + "b" comes back as "ab". The
    ''' export password loop treats a blank result as the end of decryption.
    ''' </summary>
    Private Function _DecryptString(encryptedString As String) As String
        Dim sec As New Security
        Dim returnValue As String = String.Empty
        If Not String.IsNullOrWhiteSpace(encryptedString) Then
            Dim decrypted As String = sec.Decrypt(encryptedString, encryption_key)
            For Each c As Char In decrypted
                If Not Char.IsControl(c) Then
                    ' The result is built one character at a time, skipping each character that
                    ' Char.IsControl rejects.
                    returnValue &= c
                End If
            Next
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Encrypts with the same key that _DecryptString uses. Seed calls it only for non-null
    ''' passwords.
    ''' </summary>
    Private Function _EncryptString(textToEncrypt As String) As String
        Dim sec As New Security
        Return sec.Encrypt(textToEncrypt, encryption_key)
    End Function

    ''' <summary>
    ''' Called first in the sources block, which runs only when the tables for sources and return
    ''' methods are both empty. Of the six methods, only MAIL prints batch return labels; none
    ''' prints receipt labels.
    ''' </summary>
    Private Sub _InsertDefaultReturnMethods(context As DocuProDataContext)

        Dim newRm As New ReturnMethodEntity
        newRm.ReturnMethodName = "MAIL"
        newRm.PrintBatchReturnLabel = True
        newRm.PrintReceiptReturnLabel = False
        context.ReturnMethodEntities.Add(newRm)

        newRm = New ReturnMethodEntity
        newRm.ReturnMethodName = "SELF ADDRESSED ENVELOPE"
        newRm.PrintBatchReturnLabel = False
        newRm.PrintReceiptReturnLabel = False
        context.ReturnMethodEntities.Add(newRm)

        newRm = New ReturnMethodEntity
        newRm.ReturnMethodName = "OVER THE COUNTER"
        newRm.PrintBatchReturnLabel = False
        newRm.PrintReceiptReturnLabel = False
        context.ReturnMethodEntities.Add(newRm)

        newRm = New ReturnMethodEntity
        newRm.ReturnMethodName = "IN OFFICE RETRIEVAL"
        newRm.PrintBatchReturnLabel = False
        newRm.PrintReceiptReturnLabel = False
        context.ReturnMethodEntities.Add(newRm)

        newRm = New ReturnMethodEntity
        newRm.ReturnMethodName = "EXPRESS MAIL/OVERNIGHT"
        newRm.PrintBatchReturnLabel = False
        newRm.PrintReceiptReturnLabel = False
        context.ReturnMethodEntities.Add(newRm)

        newRm = New ReturnMethodEntity
        newRm.ReturnMethodName = "FILED"
        newRm.PrintBatchReturnLabel = False
        newRm.PrintReceiptReturnLabel = False
        context.ReturnMethodEntities.Add(newRm)

        ' The save is required before sources are inserted, because _InsertDefaultSources looks up
        ' these return method IDs with database queries.
        context.SaveChanges()
    End Sub

    ''' <summary>
    ''' Each source's default return method is found by name. SingleOrDefault on the projected ID
    ''' yields 0 when no match exists. MAIL and IN PERSON default to MAIL, and TITLE CO defaults to
    ''' IN OFFICE RETRIEVAL.
    ''' </summary>
    Private Sub _InsertDefaultSources(context As DocuProDataContext)

        Dim newSource As New SourceEntity
        newSource.SourceName = "MAIL"
        newSource.DefaultReturnTypeID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "MAIL").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceEntities.Add(newSource)

        newSource = New SourceEntity
        newSource.SourceName = "IN PERSON"
        newSource.DefaultReturnTypeID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "MAIL").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceEntities.Add(newSource)

        newSource = New SourceEntity
        newSource.SourceName = "TITLE CO"
        newSource.DefaultReturnTypeID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "IN OFFICE RETRIEVAL").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceEntities.Add(newSource)

        ' The save gives the sources their IDs, which the pairing step reads back from the
        ' database.
        context.SaveChanges()
    End Sub

    ''' <summary>
    ''' Links each source to its allowed return methods: five for Mail, five for In Person and three
    ''' for Title Co, thirteen rows in all. Mail lacks Over the Counter, In Person lacks Self
    ''' Addressed Envelope, and Title Co allows Mail, In Office Retrieval and Filed.
    ''' </summary>
    Private Sub _InsertDefaultSourceReturnMethods(context As DocuProDataContext)

        'Mail swm matches
        Dim newSrm As New SourceReturnMethodsEntity
        ' The lookups run as SQL, so whether "Mail" finds the row stored as "MAIL" depends on the
        ' column's collation. A miss gives 0 from SingleOrDefault.
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Mail").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Mail").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Mail").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Self Addressed Envelope").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Mail").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "In Office Retrieval").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Mail").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Express Mail/Overnight").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Mail").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Filed").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        'In Person sqm matches
        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "In Person").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Mail").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "In Person").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Over the Counter").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "In Person").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "In Office Retrieval").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "In Person").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Express Mail/Overnight").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "In Person").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Filed").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        'Title Co srm matches
        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Title Co").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Mail").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Title Co").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "In Office Retrieval").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        newSrm = New SourceReturnMethodsEntity
        newSrm.SourceID = context.SourceEntities.Where(Function(se) se.SourceName = "Title Co").Select(Of Integer)(Function(se) se.SourceID).SingleOrDefault
        newSrm.ReturnMethodID = context.ReturnMethodEntities.Where(Function(rme) rme.ReturnMethodName = "Filed").Select(Of Integer)(Function(rme) rme.ReturnMethodID).SingleOrDefault
        context.SourceReturnMethodsEntities.Add(newSrm)

        ' One save writes all thirteen pairings. After this, _UpdateCustomerSourceAndReturnMethods
        ' can refer to the sources and methods by name.
        context.SaveChanges()
    End Sub

    ''' <summary>
    ''' First resets the lookup text, office state, security key and module key to empty, then fills
    ''' in at most one set of values chosen by the menu item. Items that no branch lists keep an
    ''' empty SecurityKey.
    ''' </summary>
    Private Sub _SetMenuItemExtendedProperties(menuItem As MenuItemEntity, item As MenuItems)

        'Set default values.
        menuItem.LookupDisplayText = String.Empty
        menuItem.OfficeState = String.Empty
        menuItem.SecurityKey = String.Empty
        menuItem.ModuleKey = String.Empty

        If item = MenuItems.BatchSearch Then
            menuItem.SecurityKey = "util_batch"
        ElseIf item = MenuItems.ReturnBatch Then
            menuItem.SecurityKey = "util_return"
        ElseIf item = MenuItems.NewReceiptSearch Then
            menuItem.SecurityKey = "rec_add"
        ElseIf item = MenuItems.ConfigureBookTypes Then
            menuItem.SecurityKey = "manage_booktypes"
        ElseIf item = MenuItems.OptionsConfigureCitySub Then
            menuItem.SecurityKey = "manage_city_subs"
        ElseIf item = MenuItems.OptionsConfigurePartyLookupList Then
            menuItem.SecurityKey = "manage_partylookup"
        ElseIf item = MenuItems.FnrReport Then
            menuItem.SecurityKey = "rep_fnr"
        ElseIf item = MenuItems.LienSearch Then
            menuItem.SecurityKey = "rep_lien_search"
        ElseIf item = MenuItems.ReTransferReport Then
            menuItem.SecurityKey = "rep_re_transfer"
        ElseIf item = MenuItems.OptionsModule Then
            menuItem.SecurityKey = "x_options"
        ElseIf item = MenuItems.OptionsModuleMarriage OrElse
               item = MenuItems.OptionsMarriage OrElse
               item = MenuItems.LicenseSearch Then
            menuItem.SecurityKey = "ml_access"
        ElseIf item = MenuItems.SetupMarriageLicenseDefaults Then
            menuItem.SecurityKey = "ml_edit_settings"
        ElseIf item = MenuItems.DirectIndexing Then
            menuItem.SecurityKey = "direct_indexing"
        ElseIf item = MenuItems.ConfigureProdTable OrElse
               item = MenuItems.ConfigureProdTableCopy Then
            menuItem.SecurityKey = "tl_add"
        ElseIf item = MenuItems.AddMarriageLicense Then
            menuItem.SecurityKey = "ml_add_license"
        ElseIf item = MenuItems.AddTorrens Then
            menuItem.SecurityKey = "at_add_torrens"
        ElseIf item = MenuItems.BdOverrideRemaining OrElse
               item = MenuItems.BdOverrideValidation Then
            menuItem.SecurityKey = "birthdeath_override_copies"
        ElseIf item = MenuItems.TitleNameSearch OrElse
               item = MenuItems.DocSearchTitle OrElse
               item = MenuItems.TitleGlobalSearch OrElse
               item = MenuItems.TitleSearch Then
            menuItem.SecurityKey = "tl_access"
        ElseIf item = MenuItems.DocSearchRec Then
            menuItem.SecurityKey = "rec_access"
        ElseIf item = MenuItems.ConfigureInstrumentTypes Then
            menuItem.SecurityKey = "manage_inst"
        ElseIf item = MenuItems.OptionsModuleWill Then
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.DocumentModuleCreate Then
            menuItem.SecurityKey = "rec_mod_cd"
        ElseIf item = MenuItems.NewTitleSearch Then
            menuItem.SecurityKey = "cust_access"
        ElseIf item = MenuItems.OptionsWill Then
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.ReturnLabelListings Then
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.ConfigureBeginningBalance Then
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.UpliftBeginningBalance Then
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.OptionsTitleApp Then
            menuItem.SecurityKey = "ws_options"
        ElseIf item = MenuItems.ConfigureUsers Then
            menuItem.SecurityKey = "x_userman"
        ElseIf item = MenuItems.ReceiptReport Then
            menuItem.SecurityKey = "rep_receipt"
        ElseIf item = MenuItems.DocumentIndexingReport Then
            menuItem.SecurityKey = "rep_index"
        ElseIf item = MenuItems.BirthDeathReport Then
            menuItem.SecurityKey = "rep_birthdeath"
        ElseIf item = MenuItems.AuditReport OrElse
               item = MenuItems.UserActivityReport OrElse
               item = MenuItems.TitlePerformanceReport OrElse
               item = MenuItems.DocumentPerformanceReport OrElse
               item = MenuItems.CashierPerformanceReport Then
            menuItem.SecurityKey = "admin_reports"
        ElseIf item = MenuItems.CustomerReport OrElse
               item = MenuItems.CustomerDetailReport OrElse
               item = MenuItems.CustomerBalanceReport Then
            menuItem.SecurityKey = "rep_cust"
        ElseIf item = MenuItems.PayOrderInstReport Then
            menuItem.SecurityKey = "rep_payorder"
            ' The doubled braces are escapes, so the format produces "{pay_order_inst} Report",
            ' with the key left in braces as lookup text.
            menuItem.LookupDisplayText = String.Format("{{{0}}} Report", "pay_order_inst")
        ElseIf item = MenuItems.CashReceiptingReport Then
            menuItem.SecurityKey = "admin_reports"
        ElseIf item = MenuItems.MortgageRegistrationReport Then
            menuItem.SecurityKey = "rep_mortgage_reg"
        ElseIf item = MenuItems.SDReTransferReport Then
            menuItem.SecurityKey = "rep_re_transfer"
            ' The state-specific transfer reports share one security key and differ only in
            ' OfficeState.
            menuItem.OfficeState = "SD"
        ElseIf item = MenuItems.NDReTransferReport Then
            menuItem.SecurityKey = "rep_re_transfer"
            menuItem.OfficeState = "ND"
        ElseIf item = MenuItems.DocumentStatusReport Then
            menuItem.SecurityKey = "rep_doc_report"
        ElseIf item = MenuItems.DocumentStatisticsReport Then
            menuItem.SecurityKey = "report_documentstatistics"
        ElseIf item = MenuItems.TimeCheckReport Then
            menuItem.SecurityKey = "rep_timecheck"
        ElseIf item = MenuItems.MarriageAppReceived Then
            menuItem.SecurityKey = "rep_marriage_apps"
        ElseIf item = MenuItems.CancelTitleReport Then
            menuItem.SecurityKey = "tl_cancel_report"
        ElseIf item = MenuItems.TitleVinReport Then
            menuItem.SecurityKey = "titles_vin_report"
        ElseIf item = MenuItems.BirthcopiesPrinted Then
            menuItem.SecurityKey = "birthdeath_view_birthcopy"
        ElseIf item = MenuItems.OptionsModuleTorrensTitle OrElse
               item = MenuItems.OptionsTorrensTitle OrElse
               item = MenuItems.UpliftTorrens Then
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.OptionsModuleTitles OrElse
               item = MenuItems.OptionsTitles OrElse
               item = MenuItems.OptionsTitleLien OrElse
               item = MenuItems.OptionsTitleAppearance OrElse
               item = MenuItems.ConfigureTitleFees OrElse
               item = MenuItems.UpliftTitles Then
            ' Title configuration items carry the TL module key in addition to the common manage
            ' key.
            menuItem.ModuleKey = "TL"
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.TvinSearch Then
            menuItem.SecurityKey = "titles_verify_protected_vin"
        ElseIf item = MenuItems.ConfigureXferFlag Then
            menuItem.ModuleKey = "XF"
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.ConfigureWillFlag Then
            menuItem.ModuleKey = "WF"
            menuItem.SecurityKey = "x_manage"
        ElseIf item = MenuItems.ReturnRejected Then
            menuItem.SecurityKey = "er_edit_rejection"
        ElseIf item = MenuItems.EditVendors Then
            menuItem.SecurityKey = "eRecording_AllowEditEVendors"
        ElseIf item = MenuItems.EnableUserAccess Then
            menuItem.SecurityKey = "eRecording_AllowManage"
        ElseIf item = MenuItems.ConfigureTorrensTitleSettings OrElse
               item = MenuItems.SetupTorrensDefaults OrElse
               item = MenuItems.SetupTorrensPreferences Then
            menuItem.SecurityKey = "at_edit_settings"
        ElseIf item = MenuItems.PrintLabels Then
            menuItem.SecurityKey = "print_doc_labels"
        ElseIf item = MenuItems.ReportLetterRejectionQueue Then
            menuItem.SecurityKey = "checkin_admin"
        ElseIf item = MenuItems.BatchBuilder Then
            menuItem.SecurityKey = "wf_assignbatch"
        ElseIf item = MenuItems.ReceivedStamp Then
            menuItem.SecurityKey = "access_received_stamp"
        ElseIf item = MenuItems.LabelDesignTool OrElse
               item = MenuItems.ConfigureLabels Then
            menuItem.SecurityKey = "rep_design"
        ElseIf item = MenuItems.ReportDesigner Then
            menuItem.SecurityKey = "ml_license_designer"
        ElseIf item = MenuItems.OptionsTorrensTitleDesigner Then
            menuItem.SecurityKey = "at_torrens_designer"
        ElseIf item = MenuItems.OptionsBusinessRenewalDesigner Then
            menuItem.SecurityKey = "access_business_renewal_designer"
        ElseIf item = MenuItems.BusinessFormsDesigner Then
            menuItem.SecurityKey = "access_business_forms_designer"
        ElseIf item = MenuItems.EmailImages Then
            menuItem.SecurityKey = "email_images"
        ElseIf item = MenuItems.AccessUserAlerts Then
            menuItem.SecurityKey = "access_user_alerts"
        ElseIf item = MenuItems.BirthDeathWildcard Then
            menuItem.SecurityKey = "birthdeath_access"
        ElseIf item = MenuItems.AddAtWildcard Then
            menuItem.SecurityKey = "at_access"
        ElseIf item = MenuItems.BusinessRegApplication Then
            menuItem.SecurityKey = "access_business_registration"
        ElseIf item = MenuItems.AddMlWildcard Then
            menuItem.SecurityKey = "ml_access"
        ElseIf item = MenuItems.DocSearchPn Then
            menuItem.SecurityKey = "doc_access"
        ElseIf item = MenuItems.MyWorkflow Then
            menuItem.SecurityKey = "rep_myworkflow"
        ElseIf item = MenuItems.TableAssignmentReport OrElse
               item = MenuItems.TableMonitorReport OrElse
               item = MenuItems.TableActivityReport Then
            menuItem.SecurityKey = "rep_table"
        ElseIf item = MenuItems.ConfigureSvqUtility Then
            menuItem.SecurityKey = "util_purge_svq"
            ' The SVQ purge utility is the only configuration item here bound to an office state.
            menuItem.OfficeState = "KS"
        End If
    End Sub

    ''' <summary>
    ''' Chooses the type from the member's name using case-sensitive substring tests, checked in
    ''' order. The first condition reduces to: the name contains "Configure", "Option" or "Manage".
    ''' For example, OptionsConfigureCitySub becomes Config, ReportDesigner becomes Report,
    ''' LienSearch becomes Search and EnableUserAccess becomes Action.
    ''' </summary>
    Private Sub _SetMenuItemType(menuItem As MenuItemEntity, item As MenuItems)

        If Not (Not item.ToString.Contains("Configure") AndAlso Not item.ToString.Contains("Option")) OrElse
           item.ToString.Contains("Manage") Then
            menuItem.MenuItemTypeID = MenuItemTypes.Config
        ElseIf item.ToString.Contains("Report") Then
            menuItem.MenuItemTypeID = MenuItemTypes.Report
        ElseIf item.ToString.Contains("Search") Then
            menuItem.MenuItemTypeID = MenuItemTypes.Search
        Else
            menuItem.MenuItemTypeID = MenuItemTypes.Action
        End If
    End Sub

    ''' <summary>
    ''' Runs once, in the first-time sources block, after the sources and return methods have been
    ''' saved. Customers with PrintReturnLabels = 0 get the In Person source and the In Office
    ''' Retrieval return method. If either name finds no row, its scalar subquery yields NULL, which
    ''' is written instead.
    ''' </summary>
    Private Sub _UpdateCustomerSourceAndReturnMethods(context As DocuProDataContext)
        context.Database.ExecuteSqlCommand("UPDATE dbo.Customers SET SourceTypeID = (SELECT SourceId FROM Sources WHERE SourceName = 'In Person'), ReturnMethodID = (SELECT ReturnMethodID FROM ReturnMethods WHERE ReturnMethodName = 'In Office Retrieval') WHERE PrintReturnLabels = 0")
    End Sub

End Class
End Namespace
