' Adds four security keys to the Titles key group and grants each one to every role that already
' holds the tl_edit key. Down removes those grants and keys. Up inserts all Keys rows first and
' the RoleKeys rows after them, so every grant names a key that already exists. Five update
' descriptions share RELEASE_VERSION: one per key and one for the grants.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2018_2_1
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_2_1))

        Private Const RELEASE_VERSION As String = "2018.2.1.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201801050025559_2018_2_1"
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
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Adding Transfer Title security key", RELEASE_VERSION),
                    New DBUpdate("Adding Duplicate Title security key", RELEASE_VERSION),
                    New DBUpdate("Adding In-Lieu Of Title security key", RELEASE_VERSION),
                    New DBUpdate("Adding Surrender Title security key", RELEASE_VERSION),
                    New DBUpdate("Setting Titles security keys", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()
            ' Each insert copies KeyGroupID from the KeyGroups row named Titles. If no such group
            ' exists, no key row is inserted. If several exist, one row per group is attempted
            ' with the same KeyID. New keys get an empty description and Warning 0.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'tl_transfer', KeyGroupID, 'Transfer Titles', '', 0 FROM KeyGroups WHERE GroupName = 'Titles'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'tl_duplicate', KeyGroupID, 'Duplicate Titles', '', 0 FROM KeyGroups WHERE GroupName = 'Titles'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'tl_inlieuof', KeyGroupID, 'In-Lieu Of Titles', '', 0 FROM KeyGroups WHERE GroupName = 'Titles'")
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'tl_surrender', KeyGroupID, 'Surrender Titles', '', 0 FROM KeyGroups WHERE GroupName = 'Titles'")

            ' The correlated EXISTS picks only roles that hold tl_edit. For example, a role 3 with
            ' a (3, 'tl_edit') row receives (3, 'tl_transfer') here and, through the next three
            ' statements, the other three keys. Roles without tl_edit get none. Roles that gain
            ' tl_edit after this runs are not covered by these inserts.
            Sql("INSERT INTO [dbo].[RoleKeys] ([RoleId], [KeyId]) SELECT RoleID, 'tl_transfer' FROM Roles WHERE EXISTS (SELECT 1 FROM RoleKeys WHERE RoleKeys.KeyId = 'tl_edit' AND RoleKeys.RoleId = Roles.RoleID)")
            Sql("INSERT INTO [dbo].[RoleKeys] ([RoleId], [KeyId]) SELECT RoleID, 'tl_duplicate' FROM Roles WHERE EXISTS (SELECT 1 FROM RoleKeys WHERE RoleKeys.KeyId = 'tl_edit' AND RoleKeys.RoleId = Roles.RoleID)")
            Sql("INSERT INTO [dbo].[RoleKeys] ([RoleId], [KeyId]) SELECT RoleID, 'tl_inlieuof' FROM Roles WHERE EXISTS (SELECT 1 FROM RoleKeys WHERE RoleKeys.KeyId = 'tl_edit' AND RoleKeys.RoleId = Roles.RoleID)")
            Sql("INSERT INTO [dbo].[RoleKeys] ([RoleId], [KeyId]) SELECT RoleID, 'tl_surrender' FROM Roles WHERE EXISTS (SELECT 1 FROM RoleKeys WHERE RoleKeys.KeyId = 'tl_edit' AND RoleKeys.RoleId = Roles.RoleID)")
        End Sub

        Public Overrides Sub Down()
            ' For each key, the RoleKeys rows are deleted before the Keys row, so no grant is left
            ' pointing at a removed key. Deleting a key that was never inserted affects no rows.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'tl_transfer'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'tl_transfer'")

            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'tl_duplicate'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'tl_duplicate'")

            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'tl_inlieuof'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'tl_inlieuof'")

            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'tl_surrender'")
            Sql("DELETE FROM [dbo].[Keys] WHERE KeyID = 'tl_surrender'")
        End Sub
    End Class

End Namespace
