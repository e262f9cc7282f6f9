' Adds two permission keys for batch scanning tools to the Keys table and removes them on
' rollback, and reports a release note through IDBUpdate. Entity Framework reads Id and Target to
' place the migration and store its model snapshot, then calls Up to apply it or Down to revert
' it.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class _2020_2_6_2
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2020_2_6_2))
        Private Const RELEASE_VERSION = "2020.2.0.0"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                ' The timestamp prefix sets this migration's place in the sequence, because Entity
                ' Framework orders migrations by Id.
                Return "202003112309377_2020_2_6_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)

                ' A new list is built on each read, so every caller gets one entry tagged
                ' 2020.2.0.0.
                updates.Add(New DBUpdate("Added new security keys for eraser tool and lighten\darken in Batch Scanning", RELEASE_VERSION))

                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' KeyGroupID is copied from the 'Batch Scanning' group. If that group is missing, no
            ' key row is added; if several groups share the name, one key row is added per group.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'batch_scan_allow_erase', KeyGroupID, 'Eraser Tool', '', 0 FROM KeyGroups WHERE GroupName = 'Batch Scanning'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'batch_scan_allow_brightendarken', KeyGroupID, 'Lighten/Darken Image', '', 0 FROM KeyGroups WHERE GroupName = 'Batch Scanning'")
        End Sub

        Public Overrides Sub Down()
            ' Each key's role assignments are deleted before the key, so no RoleKeys row is left
            ' referring to a removed key.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'batch_scan_allow_erase'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'batch_scan_allow_erase'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'batch_scan_allow_brightendarken'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'batch_scan_allow_brightendarken'")
        End Sub

    End Class
End Namespace
