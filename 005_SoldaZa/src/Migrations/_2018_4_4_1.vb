' Adds a security key for running a complete document extract to the Utilities key group, and on
' rollback removes it together with its role assignments. Entity Framework uses the Id and Target
' metadata to order and record the step, and UpdateDescriptions labels it with release 2018.4.4.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_4_1
        Inherits DbMigration

        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2018_4_4_1))
        ''' <summary>
        ''' This label is shared by every entry that UpdateDescriptions returns.
        ''' </summary>
        Private Const RELEASE_VERSION As String = "2018.4.4.0"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201808151700001_2018_4_4_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)

                Updates.Add(New DBUpdate("Add new security key for running a complete document extract", RELEASE_VERSION))

                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The INSERT ... SELECT takes KeyGroupID from every KeyGroups row named Utilities.
            ' With no such group nothing is inserted and no error is raised. With two such groups,
            ' two rows with the same KeyID are attempted.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'util_run_complete_document_extract', KeyGroupID, 'Run Document Extract', '', 0 FROM KeyGroups WHERE GroupName = 'Utilities'")
        End Sub

        Public Overrides Sub Down()
            ' RoleKeys rows are deleted first so that no role is left holding a KeyID that no
            ' longer exists in Keys.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'util_run_complete_document_extract'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'util_run_complete_document_extract'")
        End Sub
    End Class
End Namespace
