' Turns AutoRoll off for every book type whose MaxPagesPerBook is 0, as a one-time data update
' with no schema change. The migration reports one update description tagged with RELEASE_VERSION.
' Entity Framework orders and records it by its Id and Target metadata.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class DisableAutoRollForZeroPageBooks
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    ''' <summary>
    ''' Resource lookup for this class. Its "Target" entry is the model state Entity Framework
    ''' expects after this migration.
    ''' </summary>
    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(DisableAutoRollForZeroPageBooks))
    Private Const RELEASE_VERSION As String = "2020.3.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202006111906217_2020_3_6_1"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataSource As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadataTarget As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property


    Public ReadOnly Property UpdateDescriptions() As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim updates As New List(Of DocuProCommon.POCO.DBUpdate)

            updates.Add(New DocuProCommon.POCO.DBUpdate("Database update to make sure all books that have a max pages of 0 are set to have autoroll disabled", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' Only rows with MaxPagesPerBook exactly 0 change. A type with a limit of 1 keeps its
        ' AutoRoll value, and a null MaxPagesPerBook does not match either.
        Sql("Update BookTypes Set AutoRoll = 0 Where MaxPagesPerBook = 0")
    End Sub

    ''' <summary>
    ''' Down issues no statements, so rolling back keeps the AutoRoll values Up wrote. Earlier
    ''' settings are not restored.
    ''' </summary>
    Public Overrides Sub Down()
    End Sub
End Class
End Namespace
