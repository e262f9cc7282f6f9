' Adds the image_allow_erase security key, named Eraser Tool, to the Keys table under the
' Documents key group. Down removes any role grants of that key and then the key itself. The
' metadata members let Entity Framework track the step, and UpdateDescriptions reports it for
' release 2020.2.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class AddEraserImageKey
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(AddEraserImageKey))
        Private Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added new security key for eraser image tool", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataId As String Implements IMigrationMetadata.Id
            Get
                Return "202002071901595_2020_2_4_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataSource As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataTarget As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        ''' <summary>
        ''' The INSERT takes KeyGroupID from a SELECT rather than a literal. It therefore adds one
        ''' row for each KeyGroups row named Documents, and none if that group is missing.
        ''' </summary>
        Public Overrides Sub Up()
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'image_allow_erase', KeyGroupID, 'Eraser Tool', '', 0 FROM KeyGroups WHERE GroupName = 'Documents'")
        End Sub

        ''' <summary>
        ''' RoleKeys rows are deleted first so that no role assignment is left pointing at the key
        ''' once the key is removed.
        ''' </summary>
        Public Overrides Sub Down()
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'image_allow_erase'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'image_allow_erase'")
        End Sub
    End Class
End Namespace
