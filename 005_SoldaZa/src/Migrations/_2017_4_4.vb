' Defines an Entity Framework migration that adds a batch-scanning security key for overwriting
' existing images. It grants the key to every role that already holds the util_batch key. Up
' inserts the key before the grants so that each new RoleKeys row names an existing key, and Down
' deletes the grants before the key. UpdateDescriptions reports the change under one release
' string.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_4_4
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager

        Private Const RELEASE_VERSION As String = "2017.4.4.0"

        Public Sub New()
            Resources = New ResourceManager(GetType(_2017_4_4))
        End Sub

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework orders and records migrations by this Id, so it must stay fixed
                ' once applied.
                Return "201708161736243_2017_4_4"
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
                updates.Add(New DBUpdate("Adding Allow Overwrite Existing Images security key", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The key joins the 'Batch Scanning' group by name; if no such group exists, no key
            ' row is inserted, but the grant below still runs.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'batch_scan_previous_images', KeyGroupID, 'Allow Overwrite Existing Images', '', 0 FROM KeyGroups WHERE GroupName = 'Batch Scanning'")
            ' The outer SELECT walks every RoleKeys row of each qualifying role, so DISTINCT is
            ' needed: a role holding util_batch plus four other keys yields five rows, which
            ' collapse into one grant.
            Sql("INSERT INTO RoleKeys (RoleID, KeyID) SELECT DISTINCT RoleID, 'batch_scan_previous_images' FROM RoleKeys WHERE RoleID IN (SELECT RoleID FROM RoleKeys WHERE RoleKeys.KeyID = 'util_batch')")
        End Sub

        Public Overrides Sub Down()
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'batch_scan_previous_images'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'batch_scan_previous_images'")
        End Sub

    End Class
End Namespace
