' Adds an 'Eraser Tool' security key to the eRecording key group and removes it again on rollback.
' Up inserts the Keys row by selecting the group's KeyGroupID. Down clears the key's RoleKeys rows
' before deleting the key. UpdateDescriptions gives one description tied to the release constant,
' and the IMigrationMetadata members give Entity Framework the migration Id and the target model.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class EraserToolKeyMigration
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate


        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(EraserToolKeyMigration))
                
        Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim obj As New List(Of DBUpdate)
                obj.Add(new DBUpdate("Added new security key for eraser tool in eRecording", RELEASE_VERSION))
                Return obj
            End Get
        End Property
        
        Public Overrides Sub Up()
            ' The INSERT ... SELECT adds one Keys row for each KeyGroups row named eRecording,
            ' taking that row's KeyGroupID. If there is no such group it inserts nothing and
            ' raises no error.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'eRecording_AllowErase', KeyGroupID, 'Eraser Tool', '', 0 FROM KeyGroups WHERE GroupName = 'eRecording'")
        
        End Sub
        
        Public Overrides Sub Down()
            ' The RoleKeys rows for eRecording_AllowErase are deleted before the key itself, so no
            ' RoleKeys row is left naming a key that no longer exists in Keys.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'eRecording_AllowErase'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'eRecording_AllowErase'")
        End Sub
        
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "202003091608066_2020_2_6_1"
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
    End Class
End Namespace
