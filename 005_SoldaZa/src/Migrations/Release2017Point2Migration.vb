' Applies and reverses one release's database changes as an Entity Framework code-based migration,
' while also reporting a human-readable list of its steps through IDBUpdate. Up first seeds
' uppercase option rows, then extends WorkflowSchemas, registers a dashboard widget and security
' keys, and builds the Sources / ReturnMethods / SourceReturnMethods tables with columns and
' foreign keys that point to them. Down undoes these steps roughly in reverse, always dropping
' constraints before the columns or tables they depend on. The metadata properties give EF the
' identity and model snapshot it needs to decide whether this migration has run.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO
Imports DocuProCommon.Enums
Imports DocuProCommon.Core

Namespace Migrations

<System.CodeDom.Compiler.GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
Public NotInheritable Class Release2017Point2Migration
    Inherits DbMigration
    Implements IMigrationMetadata
    Implements IDBUpdate

    ''' <summary>
    ''' Stamped on every DBUpdate entry below, so all steps of this migration report the same
    ''' release.
    ''' </summary>
    Private Const RELEASE_VERSION As String = "2017.2"

    ''' <summary>
    ''' Resources are looked up by this class's type, so the Target snapshot must live in the
    ''' resource file that goes with this class.
    ''' </summary>
    Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Release2017Point2Migration))

    ''' <summary>
    ''' EF orders migrations by Id and records it in its history table; changing this string makes
    ''' EF treat the migration as new and run it again.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
        Get
            Return "201701051647457_2017_2"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
        Get
            ' Returns Nothing, so no source model snapshot is attached to this migration.
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
        Get
            ' Reads the "Target" entry from the class's resource file: the model snapshot EF
            ' compares against after this migration.
            Return Resources.GetString("Target")
        End Get
    End Property

    Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            ' A new list is built on every read. The entries are only descriptive text paired with
            ' RELEASE_VERSION; nothing here runs SQL or follows the order of Up exactly.
            Dim updates As New List(Of DBUpdate)
            updates.Add(New DBUpdate("Adding new options for uppercase capitalization settings for primary forms", RELEASE_VERSION))
            updates.Add(New DBUpdate("Adding new options for uppercase capitalization settings for maintenance forms", RELEASE_VERSION))
            updates.Add(New DBUpdate("Fixing spelling on one of the new option keys", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add HelperDeptID, HelperInstrumentID & HelperPrivateImageID to WorkflowSchemas", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Pending Workflow Tasks Widget", RELEASE_VERSION))
            updates.Add(New DBUpdate("Creating Workflow Catalog", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Pending Workflow Tasks widget to Workflow catalog", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add security keys for editing Historical Index Images", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Sources table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add ReturnMethods table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add SourceReturnMethods table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Source and ReturnMethod to Documents table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Source and ReturnMethod to ReceiptItemReturnTos table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add foreign key to Sources for DefaultReturnMethodID", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add foreign key to SourceReturnMethods for Sources", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add foreign key to SourceReturnMethods for ReturnMethods", RELEASE_VERSION))
            updates.Add(New DBUpdate("Insert default ReturnMethods", RELEASE_VERSION))
            updates.Add(New DBUpdate("Insert default Sources", RELEASE_VERSION))
            updates.Add(New DBUpdate("Insert default SourceReturnMethods", RELEASE_VERSION))
            updates.Add(New DBUpdate("Update Source & ReturnMethod existing Document records", RELEASE_VERSION))
            updates.Add(New DBUpdate("Setting Source & ReturnMethod to empty strings on existing records in ReceiptItemReturnTos table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add SourceTypeID & ReturnMethodID to Customers", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Foreign Keys for SourceTypeID and ReturnMethodID to Customers", RELEASE_VERSION))
            updates.Add(New DBUpdate("Update SourceTypeID and ReturnMethodID in Customers table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Source, Return Method and Received From to FieldOptions table", RELEASE_VERSION))
            updates.Add(New DBUpdate("Add Edit Book Vault Images security key", RELEASE_VERSION))
            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' Option seeding runs in two guarded batches, with the key rename between them, so the
        ' corrected 'uppercase_citysubdivision' key exists before the second batch checks its own
        ' guard.
        Dim capitalizationOptionSQL As String = _GetCapitalizationOptionsSql()
        Sql(capitalizationOptionSQL)
        ' Renames any existing row still using the misspelled key; it affects zero rows if none
        ' exists.
        Sql("UPDATE [dbo].[Options] SET [OptionKey] = 'uppercase_citysubdivision' WHERE [OptionKey] = 'uppercase_citysubdivion'")
        capitalizationOptionSQL = _GetCapitalizationOptionsSql2()
        Sql(capitalizationOptionSQL)
        ' Both helper IDs are nullable, so existing WorkflowSchemas rows need no value.
        AddColumn("dbo.WorkflowSchemas", "HelperDeptID", Function(c) c.Int(nullable:=True))
        AddColumn("dbo.WorkflowSchemas", "HelperInstrumentID", Function(c) c.Int(nullable:=True))
        ' Not nullable with a default of 0, so every existing row gets false when the column is
        ' added.
        AddColumn("dbo.WorkflowSchemas", "HelperPrivateImage", Function(c) c.Boolean(nullable:=False, defaultValueSql:="0"))
        ' The constraints are added with explicit names because Down drops them by exactly these
        ' names.
        Sql("ALTER TABLE [dbo].[WorkflowSchemas] ADD CONSTRAINT FK_WorkflowSchemas_Departments FOREIGN KEY (HelperDeptID) REFERENCES [dbo].[Departments] (DeptID);")
        Sql("ALTER TABLE [dbo].[WorkflowSchemas] ADD CONSTRAINT FK_WorkflowSchemas_Instruments FOREIGN KEY (HelperInstrumentID) REFERENCES [dbo].[Instruments] (InstrumentID);")
        'Pending Workflow Tasks
        Sql("INSERT INTO [dbo].[Widgets] ([Name], [InternalKey]) VALUES ('Pending Workflow Tasks', 8)")
        ' The widget is linked to this catalog below by matching both names, so this row must
        ' exist first.
        Sql($"INSERT INTO [dbo].[WidgetCatalog] ([Name]) VALUES ('Workflow')")
        ' The cross join pairs every widget whose Name equals the enum description with every
        ' catalog named 'Workflow'. No link is made unless that description matches the 'Pending
        ' Workflow Tasks' name inserted above.
        Sql($"INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = '{EnumHelpers.GetEnumDescription(WidgetControls.PendingWorkflowTasksWidget)}' AND wc.Name = 'Workflow'")
        'Add Edit/Delete security keys for Historical Index Images
        Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'hi_delete_image', KeyGroupID, 'Delete Historical Index Images', '', 0 FROM KeyGroups WHERE GroupName = 'Historical Index'")
        ' INSERT...SELECT adds one key per KeyGroups row named 'Historical Index', and none if
        ' that group is missing.
        Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'hi_edit_image', KeyGroupID, 'Edit Historical Index Images', '', 0 FROM KeyGroups WHERE GroupName = 'Historical Index'")
        ' ReturnMethods is created first because Sources and SourceReturnMethods get foreign keys
        ' to it. New methods print batch return labels by default (1) but not receipt return
        ' labels (0).
        CreateTable(
            "dbo.ReturnMethods",
            Function(c) New With
                {
                    .ReturnMethodID = c.Int(nullable:=False, identity:=True),
                    .ReturnMethodName = c.String(nullable:=False, maxLength:=50, unicode:=False),
                    .PrintBatchReturnLabel = c.Boolean(nullable:=False, defaultValueSql:="1"),
                    .PrintReceiptReturnLabel = c.Boolean(nullable:=False, defaultValueSql:="0")
                }) _
            .PrimaryKey(Function(t) t.ReturnMethodID)
        ' DefaultReturnTypeID is nullable (c.Int() with no arguments), so a source may have no
        ' default return method.
        CreateTable(
            "dbo.Sources",
            Function(c) New With
                {
                    .SourceID = c.Int(nullable:=False, identity:=True),
                    .SourceName = c.String(nullable:=False, maxLength:=50, unicode:=False),
                    .DefaultReturnTypeID = c.Int()
                }) _
            .PrimaryKey(Function(t) t.SourceID)
        ' The composite key allows each source/return-method pair only once.
        CreateTable(
            "dbo.SourceReturnMethods",
            Function(c) New With
                {
                    .SourceID = c.Int(nullable:=False),
                    .ReturnMethodID = c.Int(nullable:=False)
                }) _
            .PrimaryKey(Function(t) New With {t.SourceID, t.ReturnMethodID})
        ' These are free-text nullable columns of up to 50 characters, not foreign keys to the new
        ' tables.
        AddColumn("dbo.Documents", "Source", Function(c) c.String(maxLength:=50))
        AddColumn("dbo.Documents", "ReturnMethod", Function(c) c.String(maxLength:=50))
        AddColumn("dbo.ReceiptItemReturnTos", "Source", Function(c) c.String(maxLength:=50))
        AddColumn("dbo.ReceiptItemReturnTos", "ReturnMethod", Function(c) c.String(maxLength:=50))
        ' The foreign keys are added only after all three tables exist. The explicit names are the
        ' ones Down passes to DropForeignKey.
        AddForeignKey("SourceReturnMethods", "SourceID", "Sources", "SourceID", name:="FK_Sources_SourceReturnMethods")
        AddForeignKey("SourceReturnMethods", "ReturnMethodID", "ReturnMethods", "ReturnMethodID", name:="FK_ReturnMethods_SourceReturnMethods")
        AddForeignKey("Sources", "DefaultReturnTypeID", "ReturnMethods", "ReturnMethodID", name:="FK_ReturnMethods_Sources")
        ' This update and the next split existing documents by whether they are electronic. A row
        ' with eRecorded = 1, or any row listed in ePackageDocuments (even with eRecorded NULL),
        ' becomes ELECTRONIC/ELECTRONIC. For eRecorded values of NULL, 0 or 1 the two WHERE
        ' clauses are complements, so each such row is set exactly once.
        Sql("UPDATE [dbo].[documents] SET [ReturnMethod] = 'ELECTRONIC', [Source] = 'ELECTRONIC' WHERE ([dbo].[documents].[eRecorded] IS NOT NULL AND [dbo].[documents].[eRecorded] = 1) OR EXISTS(SELECT [DocID] FROM [dbo].[ePackageDocuments] WHERE [dbo].[Documents].[DocID] = [dbo].[ePackageDocuments].[DocID])")
        ' Paper documents get Source 'PAPER' but an empty ReturnMethod rather than NULL.
        Sql("UPDATE [dbo].[documents] SET [ReturnMethod] = '', [Source] = 'PAPER' WHERE ([dbo].[documents].[eRecorded] IS NULL OR [dbo].[documents].[eRecorded] = 0) AND NOT EXISTS(SELECT [DocID] FROM [dbo].[ePackageDocuments] WHERE [dbo].[Documents].[DocID] = [dbo].[ePackageDocuments].[DocID])")
        ' No WHERE clause: every existing row is set to empty strings, replacing the NULLs left by
        ' AddColumn.
        Sql("UPDATE [dbo].[ReceiptItemReturnTos] SET [ReturnMethod] = '', [Source] = ''")
        ' Both Customers columns are nullable ints, so existing customers need no value before the
        ' constraints are added.
        AddColumn("dbo.Customers", "ReturnMethodID", Function(c) c.Int())
        AddColumn("dbo.Customers", "SourceTypeID", Function(c) c.Int())
        ' No name is given, so EF generates the constraint name; Down drops it by that generated
        ' name. Changing the table or column here means changing the name in Down too.
        AddForeignKey("dbo.Customers", "ReturnMethodID", "dbo.ReturnMethods", "ReturnMethodID")
        AddForeignKey("dbo.Customers", "SourceTypeID", "dbo.Sources", "SourceID")
        ' These inserts have no column list, so the values bind by position to the current column
        ' order of FieldOptions. They also use fixed IDs 23 to 25, so the insert fails if those
        ' IDs are already taken; Down deletes them.
        Sql("INSERT INTO [dbo].[FieldOptions] VALUES (23, 1, 'Source', 1, 23)")
        Sql("INSERT INTO [dbo].[FieldOptions] VALUES (24, 1, 'Return Method', 1, 24)")
        Sql("INSERT INTO [dbo].[FieldOptions] VALUES (25, 1, 'Received From', 1, 25)")
        ' Add new security key for bv_edit_images if it isn't present
        Sql($"IF NOT EXISTS (SELECT [KeyID] FROM [dbo].[Keys] Where [KeyId] = 'bv_edit_images') BEGIN INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning])SELECT 'bv_edit_images', KeyGroupID, 'Edit Book Vault Images', '', 0 FROM KeyGroups WHERE GroupName = 'Book Vault' END")
    End Sub

    Public Overrides Sub Down()
        ' Down restores a 'caps_lock_on' option row with value 'False' if none exists, before
        ' removing the uppercase keys.
        Sql("IF NOT EXISTS (SELECT [OptionID] FROM [dbo].[Options] Where [OptionKey] = 'caps_lock_on') BEGIN INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'caps_lock_on', 'False'); END")
        ' One DELETE for each key seeded by the two capitalization batches in Up, ten in all,
        ' including the renamed citysubdivision key.
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_documents'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_receipts'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_ml'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_titles'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_torrens'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_erec'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_instrumenttype'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_customers'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_citysubdivision'")
        Sql($"DELETE FROM [dbo].[Options] WHERE [OptionKey] = 'uppercase_partylookup'")
        ' The constraints are dropped before their columns, because SQL Server refuses to drop a
        ' column a foreign key still references.
        Sql("ALTER TABLE dbo.WorkflowSchemas DROP CONSTRAINT FK_WorkflowSchemas_Departments;")
        Sql("ALTER TABLE dbo.WorkflowSchemas DROP CONSTRAINT FK_WorkflowSchemas_Instruments;")
        DropColumn("dbo.WorkflowSchemas", "HelperDeptID")
        DropColumn("dbo.WorkflowSchemas", "HelperInstrumentID")
        DropColumn("dbo.WorkflowSchemas", "HelperPrivateImage")
        'Pending Workflow Tasks
        Sql($"DELETE FROM dbo.WidgetCatalogWidgets WHERE [WidgetID] = (SELECT [ID] FROM dbo.Widgets WHERE [Name] = '{EnumHelpers.GetEnumDescription(DocuProCommon.Enums.WidgetControls.PendingWorkflowTasksWidget)}')")
        Sql($"DELETE FROM dbo.WidgetCatalog WHERE NAME = 'Workflow'")
        ' Up inserted the literal InternalKey 8, so this removes the widget only if the enum value
        ' is written into the SQL as that same number.
        Sql("DELETE FROM [dbo].[Widgets] WHERE [InternalKey] = " & WidgetControls.PendingWorkflowTasksWidget)
        'Historical Image Role Keys
        Sql($"DELETE FROM [dbo].[RoleKeys] WHERE KeyID IN ('hi_delete_image', 'hi_edit_image')")
        'Historical Image Security Keys
        Sql($"DELETE FROM [dbo].[Keys] WHERE KeyID IN ('hi_delete_image', 'hi_edit_image')")
        ' All five foreign keys are dropped before any table or Customers column they involve.
        DropForeignKey("dbo.SourceReturnMethods", "FK_Sources_SourceReturnMethods")
        DropForeignKey("dbo.SourceReturnMethods", "FK_ReturnMethods_SourceReturnMethods")
        DropForeignKey("dbo.Sources", "FK_ReturnMethods_Sources")
        DropForeignKey("dbo.Customers", "FK_dbo.Customers_dbo.ReturnMethods_ReturnMethodID")
        DropForeignKey("dbo.Customers", "FK_dbo.Customers_dbo.Sources_SourceTypeID")
        DropColumn("dbo.ReceiptItemReturnTos", "ReturnMethod")
        DropColumn("dbo.ReceiptItemReturnTos", "Source")
        DropColumn("dbo.Documents", "ReturnMethod")
        DropColumn("dbo.Documents", "Source")
        ' SourceReturnMethods goes first and ReturnMethods last, the reverse of the order Up
        ' created them in.
        DropTable("dbo.SourceReturnMethods")
        DropTable("dbo.Sources")
        DropTable("dbo.ReturnMethods")
        DropColumn("dbo.Customers", "SourceTypeID")
        DropColumn("dbo.Customers", "ReturnMethodID")
        ' Deleted without a guard, even though Up only inserted this key when it was absent.
        Sql($"DELETE FROM [dbo].[Keys] WHERE [KeyId] = 'bv_edit_images'")
        ' Removes the three positional inserts from Up by their fixed IDs, on form 1.
        Sql("DELETE FROM [dbo].[FieldOptions] WHERE [FormID] = 1 AND [FieldID] IN (23, 24, 25)")
    End Sub

    ''' <summary>
    ''' The guard checks only 'uppercase_documents'. If that key exists, none of the six rows are
    ''' inserted, even if some of the others are missing. Each row is a global default (DeptID 0,
    ''' UserID 0) set to 'False'.
    ''' </summary>
    Private Function _GetCapitalizationOptionsSql() As String
        Return $"IF NOT EXISTS (SELECT [OptionID] FROM [dbo].[Options] Where [OptionKey] = 'uppercase_documents') BEGIN INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_documents', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_receipts', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_ml', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_titles', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_torrens', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_erec', 'False'); END"
    End Function

    ''' <summary>
    ''' Same pattern as the first batch, but guarded by 'uppercase_instrumenttype' alone, covering
    ''' four more keys that all default to 'False'.
    ''' </summary>
    Private Function _GetCapitalizationOptionsSql2() As String
        Return $"IF NOT EXISTS (SELECT [OptionID] FROM [dbo].[Options] Where [OptionKey] = 'uppercase_instrumenttype') BEGIN INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_instrumenttype', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_customers', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_citysubdivision', 'False'); INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue) VALUES (0,0,'uppercase_partylookup', 'False'); END"
    End Function

End Class
End Namespace
