' Adds seven export permission keys to the Keys table, one for each search area. Each key is filed
' under the key group whose GroupName matches its area, and all seven are removed on rollback. Up
' and Down handle the same key IDs in the same order, and Down clears each key's RoleKeys rows
' before deleting the key row. Entity Framework places the migration by its Id and stores Target
' as the model snapshot. UpdateDescriptions gives a single description tagged with
' RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class AddReceiptExportSearchKeys
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        ''' <summary>
        ''' The embedded resources for this class hold the Target model snapshot.
        ''' </summary>
        Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddReceiptExportSearchKeys))

        Private Const RELEASE_VERSION As String = "2019.4.0.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework compares migration Ids as strings to decide the order in which
                ' migrations run and which are already recorded as applied. Changing this value
                ' would make a database that already ran it see it as pending.
                Return "201909051932523_2019_4_6_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                ' No source model snapshot is supplied; Entity Framework works from Target alone.
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        ''' <summary>
        ''' Builds a new list on every read. The list holds one entry that pairs the description
        ''' text with RELEASE_VERSION.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Added security keys for search grid excel exporting", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' Each insert looks up its KeyGroupID by group name, with an empty Description and
            ' Warning set to 0. A database without the named group gets no row for that key, and
            ' the other inserts still run because each is a separate statement.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'rec_grid_export', KeyGroupID, 'Export Receipts Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Receipting'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'doc_grid_export', KeyGroupID, 'Export Doc Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Documents'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'tl_grid_export', KeyGroupID, 'Export Titles Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Titles'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'at_grid_export', KeyGroupID, 'Export Torrens Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Torrens Certificates'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'ml_grid_export', KeyGroupID, 'Export Marriage License Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Marriage Licenses'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'birthdeath_grid_export', KeyGroupID, 'Export Birth & Death Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Birth & Death Records'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'access_business_reg_grid_export', KeyGroupID, 'Export Business Registration Search Results', '', 0 FROM KeyGroups WHERE GroupName = 'Business Registration'")

        End Sub

        Public Overrides Sub Down()
            ' Each pair deletes the key's RoleKeys rows first and then the key row, so no role
            ' assignment is left referring to a removed key. Deleting a key that Up never
            ' inserted, for example because its group was missing, affects no rows.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'rec_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'rec_grid_export'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'doc_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'doc_grid_export'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'tl_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'tl_grid_export'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'at_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'at_grid_export'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'ml_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'ml_grid_export'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'birthdeath_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'birthdeath_grid_export'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'access_business_reg_grid_export'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'access_business_reg_grid_export'")
        End Sub
    End Class
End Namespace
