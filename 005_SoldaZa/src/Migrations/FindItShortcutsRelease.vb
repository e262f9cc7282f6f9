' Adds one security key to the Dashboards key group as an Entity Framework migration and removes
' it on rollback. Only Up and Down touch the database. UpdateDescriptions builds a new two-entry
' list tagged with RELEASE_VERSION each time it is read.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class FindItShortcutsRelease
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(FindItShortcutsRelease))

        Private Const RELEASE_VERSION As String = "2017.4.5.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework orders migrations by Id as a string, so this Id, which begins
                ' 201708, sorts after the other Ids here, which all begin 201707.
                Return "201708291739059_2017_4_5"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                ' The ResourceManager reads resources named after this class, and Target is the
                ' "Target" entry from them.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding Maintain Find It Widget Shortcuts security key", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding additional menu items to the FindIt widget", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' KeyGroupID comes from the Dashboards row, so if that group is missing nothing is
            ' inserted. The new key is not granted to any role here.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'dash_config_findit_shortcuts', KeyGroupID, 'Add/Remove Find It Widget Shortcuts', '', 0 FROM KeyGroups WHERE GroupName = 'Dashboards'")
        End Sub

        Public Overrides Sub Down()
            ' RoleKeys rows are deleted first, so no role keeps a grant for a key that is removed
            ' on the next line.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'dash_config_findit_shortcuts'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'dash_config_findit_shortcuts'")
        End Sub
    End Class
End Namespace
