' Creates a 'manage_zip_codes' security key under the Maintenance key group. On rollback it
' deletes that key's role assignments and then the key itself. The migration also reports one
' update description tagged with RELEASE_VERSION. Entity Framework orders and records the
' migration by its Id and Target metadata.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddManageZipCodesKey
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddManageZipCodesKey))
    Private Const RELEASE_VERSION As String = "2020.3.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202005041443187_2020_3_3_2"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataSource As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataTarget As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property


    Public ReadOnly Property UpdateDescriptions() As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim updates As New List(Of DocuProCommon.POCO.DBUpdate)

            updates.Add(New DocuProCommon.POCO.DBUpdate("Added new security key for zip code management", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' The key group is found by name through INSERT ... SELECT. If no KeyGroups row is named
        ' 'Maintenance', nothing is inserted and no error is raised. If two rows share that name,
        ' two key rows are attempted. Description is left empty and Warning is set to 0.
        Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'manage_zip_codes', KeyGroupID, 'Manage Zip Codes', '', 0 FROM KeyGroups WHERE GroupName = 'Maintenance'")
    End Sub

    Public Overrides Sub Down()
        ' RoleKeys rows go first, so no role still lists the key when its Keys row is deleted.
        Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'manage_zip_codes'")
        Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'manage_zip_codes'")
    End Sub
End Class
End Namespace
