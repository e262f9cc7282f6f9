' Adds the CriteriaVolCert column to dbo.ReturnValidationBatches as an Entity Framework migration,
' and Down removes it again. The metadata members let EF identify and order the step.
' UpdateDescriptions gives the application one release note tagged 2020.2.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Public NotInheritable Class AddCriteriaVolCertToReturnValidationBatches
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(AddCriteriaVolCertToReturnValidationBatches))
        Private Const RELEASE_VERSION As String = "2020.2.0.0"

        ''' <summary>
        ''' Each read builds a new single-entry list, so a caller can change the returned list
        ''' without affecting later reads.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Add CriteriaVolCert to ReturnValidateBatches table", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadataId As String Implements IMigrationMetadata.Id
            Get
                Return "202001060252110_2020_2_1_1"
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
        ''' The positional arguments to String are nullable False, maxLength 10, fixedLength Nothing
        ''' and isMaxLength False, which gives a NOT NULL string column of at most 10 characters.
        ''' </summary>
        Public Overrides Sub Up()
            AddColumn("dbo.ReturnValidationBatches", "CriteriaVolCert", Function(c) c.String(False, 10, Nothing, False))
        End Sub

        ''' <summary>
        ''' Dropping the column discards any values stored in it, so rolling back and then
        ''' reapplying does not bring them back.
        ''' </summary>
        Public Overrides Sub Down()
            DropColumn("dbo.ReturnValidationBatches", "CriteriaVolCert")
        End Sub
    End Class
End Namespace
