' Adds one permission key row to the Keys table, filed under whichever key group is named
' 'Utilities', and removes it again on rollback. Entity Framework uses the Id and Target members
' to place the migration in its history. It runs Up when upgrading and Down when reverting.
' UpdateDescriptions gives a one-line description tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class AddChangeExportDateKey
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        ''' <summary>
        ''' Reads the resources embedded for this class; Target is the only value taken from it.
        ''' </summary>
        Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddChangeExportDateKey))

        Private Const RELEASE_VERSION As String = "2020.1.0.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201910171932416_2020_1_2_2"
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
                updates.Add(New DBUpdate("Added security key for changing export profile last export date", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The KeyGroupID is looked up from KeyGroups by name rather than hard-coded. If no
            ' group is named 'Utilities', the SELECT returns no rows and nothing is inserted,
            ' without any error.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'doc_change_last_export_date', KeyGroupID, 'Change Export Profile Last Export Date', '', 0 FROM KeyGroups WHERE GroupName = 'Utilities'")
        End Sub

        Public Overrides Sub Down()
            ' Role assignments are deleted before the key itself, so no RoleKeys row is left
            ' naming a key that no longer exists.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'doc_change_last_export_date'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'doc_change_last_export_date'")
        End Sub
    End Class
End Namespace
