' Adds a 'Purge SVQ Records' security key to the Utilities key group and removes it again on
' rollback. Up selects the group's KeyGroupID into a new Keys row, and Down deletes the key's
' RoleKeys rows and then the key. UpdateDescriptions and the IMigrationMetadata members give the
' description, release label, Entity Framework Id and target model.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class PurgeSvqKeyMigration
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate


        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(PurgeSvqKeyMigration))
        
        Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim obj As New List(Of DBUpdate)
                obj.Add(new DBUpdate("Added new security key for svq removal tool", RELEASE_VERSION))

                Return obj
            End Get
        End Property
        
        Public Overrides Sub Up()
            ' One Keys row is inserted for each KeyGroups row named Utilities. If there is none,
            ' nothing is inserted and no error is raised.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'util_purge_svq', KeyGroupID, 'Purge SVQ Records', '', 0 FROM KeyGroups WHERE GroupName = 'Utilities'")
        
        End Sub
        
        Public Overrides Sub Down()
            ' The RoleKeys rows for util_purge_svq are deleted first, so the following delete from
            ' Keys leaves no RoleKeys row pointing at a key that is gone.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'util_purge_svq'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'util_purge_svq'")
        End Sub
        
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "202002141739190_2020_2_4_4"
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
