' Defines an Entity Framework migration that adds the MenuItems and MenuItemTypes tables,
' registers the Find It widget in a widget catalog, and adds two export security keys. Entity
' Framework reads the Id and Target metadata to order and record the migration, then calls Up to
' apply it or Down to reverse it. UpdateDescriptions gives the host a readable list of the same
' changes under one release string. Down undoes the schema first and then deletes the rows that Up
' inserted.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.Core
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_4_2
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager

        Private Const RELEASE_VERSION As String = "2017.4.1.2"

        Public Sub New()
            Resources = New ResourceManager(GetType(_2017_4_2))
        End Sub

        ''' <summary>
        ''' Entity Framework orders migrations by this Id and stores it in the migration history, so
        ''' it must not change once applied.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201707250311138_2017_4_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                ' Reads the serialized model snapshot stored under the "Target" resource key; a
                ' missing entry yields Nothing.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' A new list is built on every read, and each entry carries the same
                ' RELEASE_VERSION, so all five appear as one release.
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding MenuItems and MenuItemTypes tables", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding ""Find It"" widget", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding ""Witness"" to marriage field validation settings (validate at least 1 witness is entered)", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding Export Historical Index security key", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding Export Book Vault security key", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' MenuItems references MenuItemTypes with cascade delete, so deleting a type removes
            ' its menu items, and the index backs the foreign key column. Text columns are
            ' non-null and default to an empty string.
            CreateTable(
                "dbo.MenuItems",
                Function(c) New With
                    {
                        .MenuItemID = c.Int(nullable:=False, identity:=True),
                        .MenuItemTypeID = c.Int(nullable:=False),
                        .DisplayText = c.String(nullable:=False, maxLength:=50, unicode:=False, defaultValue:=String.Empty),
                        .SecurityKey = c.String(nullable:=False, maxLength:=50, unicode:=False, defaultValue:=String.Empty),
                        .LinkURL = c.String(nullable:=False, maxLength:=500, unicode:=False, defaultValue:=String.Empty)
                    }) _
                .PrimaryKey(Function(t) t.MenuItemID) _
                .ForeignKey("dbo.MenuItemTypes", Function(t) t.MenuItemTypeID, cascadeDelete:=True) _
                .Index(Function(t) t.MenuItemTypeID)

            CreateTable(
                "dbo.MenuItemTypes",
                Function(c) New With
                    {
                        .MenuItemTypeID = c.Int(nullable:=False, identity:=True),
                        .Description = c.String(nullable:=False, maxLength:=25, unicode:=False, defaultValue:=String.Empty)
                    }) _
                .PrimaryKey(Function(t) t.MenuItemTypeID)

            ' Name is the enum's description text. InternalKey is the enum's numeric value,
            ' because VB concatenation renders an enum as its underlying number, written here
            ' without quotes.
            Sql("INSERT INTO [dbo].[Widgets] ([Name], [InternalKey]) VALUES ('" & CType(WidgetControls.FindIt, WidgetControls).GetEnumDescription & "', " & CType(WidgetControls.FindIt, WidgetControls) & ")")
            ' The cross join keeps every widget and catalog pair that matches the two names, so
            ' one match on each side gives one link row; no match on either side inserts nothing.
            Sql("INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w Cross Join dbo.WidgetCatalog wc WHERE w.Name = '" & CType(WidgetControls.FindIt, WidgetControls).GetEnumDescription & "' AND wc.Name = '" & CType(WidgetCatalogs.DocuPro, WidgetCatalogs).GetEnumDescription & "'")
            ' KeyGroupID comes from the group with this name. If no group has the name, no key is
            ' inserted; if two groups share it, the key is inserted once for each.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'bv_export', KeyGroupID, 'Export Book Vault', '', 0 FROM KeyGroups WHERE GroupName = 'Book Vault'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'hi_export', KeyGroupID, 'Export Historical Index', '', 0 FROM KeyGroups WHERE GroupName = 'Historical Index'")
        End Sub

        Public Overrides Sub Down()
            ' The foreign key and its index go first, which lets MenuItemTypes be dropped even
            ' though it is dropped before MenuItems.
            DropForeignKey("dbo.MenuItems", "MenuItemTypeID", "dbo.MenuItemTypes")
            DropIndex("dbo.MenuItems", New String() {"MenuItemTypeID"})
            DropTable("dbo.MenuItemTypes")
            DropTable("dbo.MenuItems")
            ' Links are deleted while the widget row still exists, because the subquery finds the
            ' widget by name; it expects at most one widget with that name.
            Sql("DELETE FROM WidgetCatalogWidgets WHERE WidgetID = (SELECT ID FROM Widgets WHERE Name = '" & CType(WidgetControls.FindIt, WidgetControls).GetEnumDescription & "')")
            Sql("DELETE FROM Widgets WHERE Name = '" & CType(WidgetControls.FindIt, WidgetControls).GetEnumDescription & "'")
            ' Each key's role assignments are removed before the key itself, which also clears
            ' grants made after Up ran.
            Sql("DELETE FROM RoleKeys WHERE KeyID = 'bv_export'")
            Sql("DELETE FROM Keys WHERE KeyID = 'bv_export'")
            Sql("DELETE FROM RoleKeys WHERE KeyID = 'hi_export'")
            Sql("DELETE FROM Keys WHERE KeyID = 'hi_export'")
        End Sub

    End Class
End Namespace
