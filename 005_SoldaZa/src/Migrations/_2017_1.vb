' Applies one release's schema and seed-data changes as an Entity Framework 6 code-based migration
' by running raw T-SQL strings built in private functions. Up builds every script first, then
' queues them with Sql in a fixed order, so later scripts see earlier results: the Description
' column exists before it is made NOT NULL, and the Statistics catalog exists before it is renamed
' to Metrics. Down deletes the added keys, columns, fee inputs and widget rows and moves catalog
' links back. Through IDBUpdate the class also exposes readable change descriptions tagged with
' the release version. Most Up scripts are wrapped in IF NOT EXISTS or IF EXISTS checks, so their
' inserts are skipped on a second run.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO

Namespace Migrations
<GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
Public NotInheritable Class _2017_1
    Inherits DbMigration
    Implements IMigrationMetadata
    Implements IDBUpdate

    ''' <summary>
    ''' Looks up the resource file that shares this class's name; the Target property reads its
    ''' "Target" entry, the serialized model snapshot Entity Framework stores with the migration.
    ''' </summary>
    Private ReadOnly Resources As New ResourceManager(GetType(_2017_1))

    ''' <summary>
    ''' Attached to every DBUpdate entry so each description is tied to this release.
    ''' </summary>
    Private Const RELEASE_VERSION As String = "2017.1"

    ''' <summary>
    ''' Entity Framework orders migrations by the timestamp prefix of this Id, so changing it moves
    ''' the migration's place in the history.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
        Get
            Return "201612082159014_2017_1"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
        Get
            ' Returns Nothing, so no source model snapshot is supplied.
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property

    Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            ' A new list is built on every read. Entries follow the order of the steps in Up, and
            ' the last several describe parts of the combined widget and catalog scripts rather
            ' than separate Sql calls.
            Dim description As New List(Of DBUpdate)
            description.Add(New DBUpdate("Adding new security keys for Book Vault & Historical Index", RELEASE_VERSION))
            description.Add(New DBUpdate("Adding Removed column to BookVault and HistoricalIndexListings", RELEASE_VERSION))
            description.Add(New DBUpdate("Add SVQ Fee Input", RELEASE_VERSION))
            description.Add(New DBUpdate("Adding RequirePagesInput column to FeeStructures", RELEASE_VERSION))
            description.Add(New DBUpdate("Add Fee Inputs for voluntary contributions on marriage licenses", RELEASE_VERSION))
            description.Add(New DBUpdate("Add Add Suspended Receipts security key", RELEASE_VERSION))
            description.Add(New DBUpdate("Adding Description field to GovernmentLots", RELEASE_VERSION))
            description.Add(New DBUpdate("Setting Description field in GovernmentLots to not allow NULL", RELEASE_VERSION))
            description.Add(New DBUpdate("Add 'Statistics' WidgetCatalog record", RELEASE_VERSION))
            description.Add(New DBUpdate("Add 'Submission Type Comparison' widget to Widgets table", RELEASE_VERSION))
            description.Add(New DBUpdate("Add 'Submission Type Comparison' widget to the 'Statistics' Widget Catalog", RELEASE_VERSION))
            description.Add(New DBUpdate("Add Manage Document Classes security key", RELEASE_VERSION))
            description.Add(New DBUpdate("Rename Submission Type Comparison widget to Recording Volume By Source", RELEASE_VERSION))
            description.Add(New DBUpdate("Rename Statistics WidgetCatalog to Metrics", RELEASE_VERSION))
            description.Add(New DBUpdate("Remove Documents Recoreded from general and move to Statistics", RELEASE_VERSION))
            description.Add(New DBUpdate("Remove Miscellaneous catalog and add Weather to General", RELEASE_VERSION))
            description.Add(New DBUpdate("Remove Citizen Activities Widget from General catalog", RELEASE_VERSION))
            Return description
        End Get
    End Property

    ''' <summary>
    ''' Sql only queues a statement; statements run in the order they are added, so the call order
    ''' below is the execution order.
    ''' </summary>
    Public Overrides Sub Up()
        'Add secConfg keys for book vault and historical index.  
        Dim sqlSecKey_Bv As String = _GetBookVaultSecurityKeySql()

        'Add removed column to book vault & historical index
        Dim sqlBv_HI_Remove As String = _GetBookVaultHistoricalIndexRemovedColumnSql()

        Dim sqlAddSvqFeeInput As String = _GetAddSvqFeeInputSql()

        Dim sqlAddReqPagesColumn As String = _GetAddRequiredPagesInput()

        Dim sqlAddVoluntaryConFeeInputs As String = _GetVolutaryContributionsFeeInputSql()

        Dim sqlAddSuspRecSecKey As String = _GetSuspendedReceiptsSecurityKeySql()

        Dim sqlAddDescriptionGovtLotColumn As String = _GetGovtLotsDescriptionSql()

        ' Must run after the add-column script, because the ALTER COLUMN fails if Description does
        ' not exist yet.
        Dim sqlMakeGovtLotDescriptionNotNULL As String = _GetGovtLotsDescriptionAllowNullSql()

        Dim sqlAddStatsCatalogAndSubmissionTypeWidget As String = _GetAddStatsCatalogAndSubmissionTypeWidgetSql()

        Dim sqlAddManageDocClassesSeckKey As String = _GetAddManageDocClassesSecurityKeySql()

        ' The rename finds the widget by InternalKey, so it matches the row inserted by the
        ' Statistics script only when this enum value equals the literal 7 used there.
        Dim sqlRenameSubmissionTypeWidget As String = _BuildRenameSubmissionTypeComparisonWidgetSql()

        ' Runs last because it is guarded on the Statistics catalog that the earlier widget script
        ' creates.
        Dim sqlUpdateCatalog As String = _GetUpdateCatalogSql()

        Sql(sqlSecKey_Bv)

        Sql(sqlBv_HI_Remove)

        Sql(sqlAddSvqFeeInput)

        Sql(sqlAddReqPagesColumn)

        Sql(sqlAddVoluntaryConFeeInputs)

        Sql(sqlAddSuspRecSecKey)

        Sql(sqlAddDescriptionGovtLotColumn)

        Sql(sqlMakeGovtLotDescriptionNotNULL)

        Sql(sqlAddStatsCatalogAndSubmissionTypeWidget)

        Sql(sqlAddManageDocClassesSeckKey)

        Sql(sqlRenameSubmissionTypeWidget)

        Sql(sqlUpdateCatalog)
    End Sub

    Public Overrides Sub Down()
        ' Only bv_edit_records is tested; if it exists, all five Book Vault and Historical Index
        ' keys are deleted.
        Sql("IF EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyId] = 'bv_edit_records') BEGIN" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'bv_edit_records'" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'bv_remove_records'" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'bv_create_documents'" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'hi_edit_records'" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'hi_remove_records'" &
            " END")

        ' DropColumn has no existence check, so Down fails if either Removed column is already
        ' gone.
        DropColumn("BookVault", "Removed")
        DropColumn("HistoricalIndexListings", "Removed")

        ' Receipt inputs that reference the SVQ fee input are deleted first so the FeeInputs row
        ' can then be removed; "=" expects the subquery to return at most one FeeInputID.
        Sql("DELETE FROM ReceiptInputs WHERE FeeInputID = (SELECT FeeInputID FROM FeeInputs Where Code = '[svq]')")

        ' LIKE '%svq%' removes every fee item whose formula contains that text anywhere, not only
        ' exact references.
        Sql("DELETE FROM FeeItems WHERE Formula Like '%svq%'")

        Sql("DELETE FROM FeeInputs WHERE Code = '[svq]'")

        DropColumn("FeeStructures", "RequirePagesInput")

        ' IN is used here because two fee input codes are matched at once, unlike the single SVQ
        ' code above.
        Sql("DELETE FROM ReceiptInputs WHERE FeeInputID IN (SELECT FeeInputID FROM FeeInputs Where Code = '[voluntarycon1]' OR Code = '[voluntarycon2]')")

        Sql("DELETE FROM FeeItems WHERE Formula Like '%voluntarycon1%' OR Formula Like '%voluntarycon2%'")

        Sql("DELETE FROM FeeInputs WHERE Code = '[voluntarycon1]' OR Code = '[voluntarycon2]'")

        Sql("IF EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyID] = 'rec_suspend') BEGIN" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'rec_suspend'" &
            " END")

        DropColumn("GovernmentLots", "Description")

        ' Both catalog names are matched because the catalog is called Statistics or Metrics
        ' depending on whether the rename step in Up ran; link rows are deleted before the catalog
        ' rows they point to.
        Sql("DELETE FROM WidgetCatalogWidgets WHERE CatalogID IN (SELECT ID From WidgetCatalog WHERE Name IN ('Statistics', 'Metrics'))")
        Sql("DELETE FROM WidgetCatalog WHERE Name IN ('Statistics', 'Metrics')")
        ' Dashboard placements are deleted before the widget rows, under both widget names, for
        ' the same reason.
        Sql("DELETE FROM UserDashboardWidgets WHERE WidgetID IN (SELECT ID From Widgets WHERE Name IN ('Submission Type Comparison', 'Recording Volume By Source'))")
        Sql("DELETE From Widgets WHERE Name IN ('Submission Type Comparison', 'Recording Volume By Source')")

        Sql("IF EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyID] = 'manage_doc_classes') BEGIN" &
            " DELETE FROM [dbo].[Keys] WHERE [KeyID] = 'manage_doc_classes'" &
            " END")

        Sql("UPDATE [dbo].[Widgets] SET [Name] = 'Submission Type Comparison' WHERE [InternalKey] = " & ESPWidgetType.SubmissionTypeComparison)

        Sql("UPDATE [dbo].[WidgetCatalog] SET [Name] = 'Statistics' WHERE [Name] = 'Metrics'; ")

        ' Moves the Documents Recorded link out of the Statistics catalog and re-adds it to
        ' General.
        Sql("DELETE FROM [dbo].[WidgetCatalogWidgets] WHERE CatalogId = (SELECT ID FROM WidgetCatalog WHERE Name = 'Statistics') AND WidgetID = (SELECT ID From Widgets WHERE Name = 'Documents Recorded'); " &
            "INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = 'Documents Recorded' AND wc.Name = 'General'; ")

        ' Recreates the Miscellaneous catalog, links Weather to it, then removes Weather's link
        ' from General, reversing _GetUpdateCatalogSql.
        Sql("INSERT INTO [dbo].[WidgetCatalog] ([Name]) VALUES ('Miscellaneous'); " &
            "INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = 'Weather' AND wc.Name = 'Miscellaneous'; " &
            "DELETE FROM [dbo].[WidgetCatalogWidgets] WHERE CatalogId = (SELECT ID FROM WidgetCatalog WHERE Name = 'General') AND WidgetID = (SELECT ID From Widgets WHERE Name = 'Weather'); ")

        ' Restores Citizen Activities to the General catalog.
        Sql("INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = 'Citizen Activities' AND wc.Name = 'General'; ")

    End Sub

    Private Function _BuildRenameSubmissionTypeComparisonWidgetSql() As String
        ' VB's & turns the enum into its underlying number, so the WHERE clause compares
        ' InternalKey to a bare integer literal.
        Return "UPDATE [dbo].[Widgets] SET [Name] = 'Recording Volume By Source' WHERE [InternalKey] = " & ESPWidgetType.SubmissionTypeComparison
    End Function

    Private Function _GetAddManageDocClassesSecurityKeySql() As String
        ' The key is inserted through a SELECT on KeyGroups, so if no 'Maintenance' group exists
        ' nothing is inserted and no error is raised.
        Return "IF NOT EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyID] = 'manage_doc_classes') BEGIN" &
            " INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])" &
            " SELECT 'manage_doc_classes', KeyGroupID, 'Manage Document Classes', '', 0 FROM [dbo].[KeyGroups] WHERE [GroupName] = 'Maintenance';" &
            " END"
    End Function

    Private Function _GetAddStatsCatalogAndSubmissionTypeWidgetSql() As String
        ' Only the catalog is checked, so the widget and its link are inserted just on the first
        ' run. The CROSS JOIN pairs each widget named 'Submission Type Comparison' with each
        ' catalog named 'Statistics'; with one of each it yields one link row.
        Return "IF NOT EXISTS (SELECT [ID] FROM [dbo].[WidgetCatalog] Where [Name] = 'Statistics') BEGIN" &
                " INSERT INTO [dbo].[WidgetCatalog] ([Name]) VALUES ('Statistics');" &
                " INSERT INTO [dbo].[Widgets] ([Name], [InternalKey]) VALUES ('Submission Type Comparison', 7);" &
                " INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = 'Submission Type Comparison' AND wc.Name = 'Statistics';" &
                " END"
    End Function

    Private Function _GetGovtLotsDescriptionAllowNullSql() As String
        ' Every row's Description is set to '' first, including rows that already have a value,
        ' because ALTER COLUMN to NOT NULL fails while any NULL remains. This script has no guard,
        ' so it blanks descriptions every time it runs.
        Return "UPDATE [dbo].[GovernmentLots] SET [Description] = ''; " &
            "ALTER TABLE [dbo].[GovernmentLots] ALTER COLUMN [Description] VARCHAR(50) NOT NULL; "
    End Function

    Private Function _GetGovtLotsDescriptionSql() As String
        ' Checking sys.columns lets the ADD be skipped when the column already exists; Object_ID
        ' resolves the unqualified table name through the default schema.
        Return "IF NOT EXISTS (SELECT * FROM sys.columns WHERE Name = 'Description' AND Object_ID = Object_ID('GovernmentLots')) BEGIN" &
            " ALTER TABLE [dbo].[GovernmentLots] ADD [Description] VARCHAR(50) NULL;" &
            " END"
    End Function

    Private Function _GetSuspendedReceiptsSecurityKeySql() As String
        ' Besides adding the key, every role that holds rec_add is granted rec_suspend, so
        ' existing receipting users get the new permission without manual setup.
        Return "IF NOT EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyID] = 'rec_suspend') BEGIN " &
            "INSERT INTO Keys ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])" &
            " SELECT 'rec_suspend', KeyGroupID, 'Add Suspended Receipts', '', 0 FROM KeyGroups" &
            " WHERE GroupName = 'Receipting';" &
            " INSERT INTO [dbo].[RoleKeys] ([RoleId], [KeyId])" &
            " SELECT RoleId, 'rec_suspend' FROM [dbo].[RoleKeys] WHERE [KeyId] = 'rec_add';" &
            " END"

    End Function

    Private Function _GetUpdateCatalogSql() As String
        ' The whole block depends on a catalog named Statistics, so it runs at most once: after
        ' the rename no such catalog exists. Miscellaneous links are deleted before the catalog
        ' row itself; Weather moves to General, and Citizen Activities is removed from General.
        Return "IF EXISTS (SELECT [ID] FROM [dbo].[WidgetCatalog] WHERE [Name] = 'Statistics') BEGIN" &
                " UPDATE [dbo].[WidgetCatalog] SET [Name] = 'Metrics' WHERE [Name] = 'Statistics';" &
                " DELETE FROM [dbo].[WidgetCatalogWidgets] WHERE [CatalogID] = (SELECT [ID] FROM [dbo].[WidgetCatalog] WHERE [Name] = 'General') AND [WidgetID] = (SELECT [ID] FROM [dbo].[Widgets] WHERE [Name] = 'Documents Recorded');" &
                " INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = 'Documents Recorded' AND wc.Name = 'Metrics';" &
                " DELETE FROM [dbo].[WidgetCatalogWidgets] WHERE [CatalogID] = (SELECT [ID] FROM [dbo].[WidgetCatalog] WHERE [Name] = 'Miscellaneous');" &
                "DELETE FROM [dbo].[WidgetCatalog] WHERE [Name] = 'Miscellaneous';" &
                "INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = 'Weather' AND wc.Name = 'General'; " &
                "DELETE FROM [dbo].[WidgetCatalogWidgets] WHERE [CatalogID] = (SELECT [ID] FROM [dbo].[WidgetCatalog] WHERE [Name] = 'General') AND [WidgetID] = (SELECT [ID] FROM [dbo].[Widgets] WHERE [Name] = 'Citizen Activities');" &
                " END"
    End Function

    Private Function _GetVolutaryContributionsFeeInputSql() As String
        ' Only the App1 name is checked, so both inputs are inserted together or not at all;
        ' SortOrder 1100 and 1110 keep App2 listed right after App1.
        Return "IF NOT EXISTS (SELECT [FeeInputID] FROM [dbo].[FeeInputs] Where [Name] = 'Voluntary Contribution App1') BEGIN" &
            " INSERT INTO FeeInputs ([Name], [Code], [Type], [SortOrder]) VALUES ('Voluntary Contribution App1','[voluntarycon1]','b',1100);" &
            " INSERT INTO FeeInputs ([Name], [Code], [Type], [SortOrder]) VALUES ('Voluntary Contribution App2','[voluntarycon2]','b',1110);" &
            " END"
    End Function

    Private Function _GetAddRequiredPagesInput() As String
        ' DEFAULT 1 fills every existing fee structure with 1 when the NOT NULL column is added.
        Return "IF NOT EXISTS (SELECT * FROM sys.columns WHERE Name = 'RequirePagesInput' AND Object_ID = Object_ID('FeeStructures')) BEGIN" &
            " ALTER TABLE [dbo].[FeeStructures] ADD RequirePagesInput bit NOT NULL DEFAULT 1;" &
            " END"
    End Function

    Private Function _GetAddSvqFeeInputSql() As String
        ' Unlike the voluntary contribution inputs, this row also sets InternalType to
        ' 'create_svq'.
        Return "IF NOT EXISTS (SELECT [FeeInputID] FROM [dbo].[FeeInputs] Where [Name] = 'SVQ') BEGIN" &
            " INSERT INTO [dbo].[FeeInputs] (Name, Code, Type, InternalType, SortOrder) VALUES ('SVQ', '[svq]', 'b', 'create_svq', 1010)" &
            " END"
    End Function

    Private Function _GetBookVaultHistoricalIndexRemovedColumnSql() As String
        ' Only BookVault is checked; both tables get Removed together, and existing rows are set
        ' to 0 by the default.
        Return "IF NOT EXISTS (SELECT * FROM sys.columns WHERE Name = 'Removed' AND Object_ID = Object_ID('BookVault')) BEGIN" &
            " ALTER TABLE [dbo].[BookVault] ADD [Removed] bit NOT NULL DEFAULT 0;" &
            " ALTER TABLE [dbo].[HistoricalIndexListings] ADD [Removed] bit NOT NULL DEFAULT 0;" &
            " END"
    End Function

    Private Function _GetBookVaultSecurityKeySql() As String
        ' Only bv_edit_records is checked before all five keys are inserted. Some pieces join
        ' without a space, as in "[Warning])SELECT"; T-SQL still parses this because the closing
        ' parenthesis ends the token. A key whose KeyGroups name is missing is silently not
        ' inserted.
        Return "IF NOT EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyId] = 'bv_edit_records') BEGIN" &
                " INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])" &
                "SELECT 'bv_edit_records', KeyGroupID, 'Edit Book Vault Records', '', 0 FROM KeyGroups WHERE GroupName = 'Book Vault';" &
                "INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])" &
                "SELECT 'bv_remove_records', KeyGroupID, 'Remove Book Vault Records', '', 0 FROM KeyGroups WHERE GroupName = 'Book Vault'; " &
                "INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'bv_create_documents', KeyGroupID, 'Create Documents', '', 0 FROM KeyGroups WHERE GroupName = 'Book Vault'; " &
                "INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])" &
                " SELECT 'hi_edit_records', KeyGroupID, 'Edit Historical Index Records', '', 0 FROM KeyGroups WHERE GroupName = 'Historical Index'; " &
                "INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])" &
                "SELECT 'hi_remove_records', KeyGroupID, 'Remove Historical Index Records', '', 0 FROM KeyGroups WHERE GroupName = 'Historical Index';" &
                "END"
    End Function

End Class
End Namespace
