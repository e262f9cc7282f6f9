' Defines an Entity Framework migration that adds two reporting security keys, Run Document Report
' and Run Abstract of Death Report, to the 'Reporting' key group. Up grants only the first key, to
' every role in Roles; the second key gets no RoleKeys rows. Down removes each key's role rows
' before the key itself. UpdateDescriptions lists three entries under one release string.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_4_6
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager

        Private Const RELEASE_VERSION As String = "2017.4.6.0"

        Public Sub New()
            Resources = New ResourceManager(GetType(_2017_4_6))
        End Sub

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework orders and records migrations by this Id, so it must stay fixed
                ' once applied.
                Return "201709081646555_2017_4_6"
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
                updates.Add(New DBUpdate("Adding Run Document Report security key", RELEASE_VERSION))
                updates.Add(New DBUpdate("Setting Run Document Report security", RELEASE_VERSION))
                updates.Add(New DBUpdate("Setting Run Abstract of Death Report security", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The key is inserted before the grant so that the RoleKeys rows refer to an existing
            ' key. If no 'Reporting' group exists, no key is inserted.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'rep_doc_report', KeyGroupID, 'Run Document Report', '', 0 FROM KeyGroups WHERE GroupName = 'Reporting'")
            ' This inserts one row per role with no filter, so ten roles give ten grants; roles
            ' added later get nothing from this step.
            Sql("INSERT INTO [dbo].[RoleKeys] ([RoleId], [KeyId]) SELECT RoleID, 'rep_doc_report' FROM Roles")
            ' This key is added to the same group, but Up inserts no role rows for it.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'rep_abstract_death', KeyGroupID, 'Run Abstract of Death Report', '', 0 FROM KeyGroups WHERE GroupName = 'Reporting'")
        End Sub

        Public Overrides Sub Down()
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'rep_doc_report'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'rep_doc_report'")
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'rep_abstract_death'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'rep_abstract_death'")
        End Sub

    End Class
End Namespace
