' Adds two security keys, renames an existing key and adds a required UserAddedPages column to
' ePackageImages as an Entity Framework migration. Down deletes both new keys along with their
' role grants and drops the column. It leaves the renamed KeyName as it is.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class SuspendedReceiptsRelease
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(SuspendedReceiptsRelease))

        Private Const SPRINT_1_RELEASE_VERSION = "2017.4.1.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' The prefix 201707142148358 sorts after 201707012101431 and before
                ' 201708291739059. Entity Framework therefore applies this migration after
                ' BirthDeathReportKeyPatch and before FindItShortcutsRelease.
                Return "201707142148358_2017_4_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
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
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding 'Delete Suspended Receipts' security key", SPRINT_1_RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding 'Delete pages added in other queues' eRecording security key", SPRINT_1_RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding 'UserAddedPages' column to ePackageImages table", SPRINT_1_RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()

            'Adding 'Delete Suspended Receipts' security key
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'rec_delete_suspended', KeyGroupID, 'Delete Suspended Receipts', '', 0 FROM KeyGroups WHERE GroupName = 'Receipting'")

            'Renaming  ml_delete_licence key
            Sql("Update Keys SET KeyName = 'Delete Marriage Licenses' WHERE KeyID = 'ml_delete_license'")

            'Adding 'Delete pages added in other queues' eRecording security key
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'eRecording_AllowDeleteAddedPage', KeyGroupID, 'Delete pages added in other queues', '', 0 FROM KeyGroups WHERE GroupName = 'eRecording'")

            'Adding 'UserAddedPages'
            AddColumn("dbo.ePackageImages", "UserAddedPages", Function(c) c.String(nullable:=False, maxLength:=25, unicode:=False))

        End Sub

        Public Overrides Sub Down()
            ' For each key, its RoleKeys rows are deleted before the Keys row, so no grant is left
            ' pointing at a removed KeyID.
            Sql("DELETE FROM RoleKeys WHERE KeyID = 'rec_delete_suspended'")
            Sql("DELETE FROM Keys WHERE KeyID = 'rec_delete_suspended'")
            Sql("DELETE FROM RoleKeys WHERE KeyID = 'eRecording_AllowDeleteAddedPage'")
            Sql("DELETE FROM Keys WHERE KeyID = 'eRecording_AllowDeleteAddedPage'")
            DropColumn("dbo.ePackageImages", "UserAddedPages")
        End Sub
    End Class

End Namespace
