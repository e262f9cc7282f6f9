' Describes a database migration to Entity Framework and to the application's update list. The
' IMigrationMetadata members give the Id and target model that EF uses to track the step.
' UpdateDescriptions reports one readable entry tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class AddAuditingExclusions
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ''' <summary>
        ''' Resources are looked up under this class's type, and the serialized target model is read
        ''' from them under the key Target.
        ''' </summary>
        Private ReadOnly Resources As New ResourceManager(GetType(AddAuditingExclusions))
        Private Const RELEASE_VERSION As String = "2020.2.0.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added auditing exclusions for specific option keys", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        ''' <summary>
        ''' EF records this Id in its migration history and orders migrations by it, so changing the
        ''' Id makes an applied migration look pending again.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadataId As String Implements IMigrationMetadata.Id
            Get
                Return "202001272317305_2020_2_3_2"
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

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()

        End Sub
    End Class
End Namespace
