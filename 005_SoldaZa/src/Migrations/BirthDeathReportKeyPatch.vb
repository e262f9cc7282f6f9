' Adds one security key to the Reporting key group as an Entity Framework migration and removes it
' on rollback. Entity Framework uses the Id and Target metadata to order and record the migration
' and then calls Up or Down. UpdateDescriptions gives a readable change list tagged with
' PATCH_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class BirthDeathReportKeyPatch
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(BirthDeathReportKeyPatch))

        Private Const PATCH_VERSION As String = "2017.3 P5"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201707012101431_2017_3_P5"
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
                updates.Add(New DBUpdate("Adding Run Birth & Death Report security key", PATCH_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The key row copies KeyGroupID from the Reporting group, so if no KeyGroups row has
            ' that GroupName the SELECT returns no rows and no key is inserted.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'rep_birthdeath', KeyGroupID, 'Run Birth & Death Report', '', 0 FROM KeyGroups WHERE GroupName = 'Reporting'")
        End Sub

        Public Overrides Sub Down()
            ' Role grants go before the key, so no RoleKeys row is left pointing at a KeyID that
            ' is no longer in Keys.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'rep_birthdeath'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'rep_birthdeath'")
        End Sub
    End Class
End Namespace
