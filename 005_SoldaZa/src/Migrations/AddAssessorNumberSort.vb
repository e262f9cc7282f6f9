' Adds a required integer Sort column to the AssessorNumbers table and drops it again on rollback.
' The migration also reports one update description tagged with RELEASE_VERSION. Entity Framework
' reads the Id and Target metadata to order and record the migration, then calls Up or Down.
' UpdateDescriptions is a separate read that builds a fresh list on every call.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddAssessorNumberSort
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    ''' <summary>
    ''' Resource lookup keyed to this class. Only its "Target" entry is read, as the model state
    ''' expected after this migration.
    ''' </summary>
    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddAssessorNumberSort))
    Private Const RELEASE_VERSION As String = "2021.2.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202102191819413_2021_2_4_1"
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

            updates.Add(New DocuProCommon.POCO.DBUpdate("Added sort field to Assessor Numbers table.", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' The default of 0 fills every existing row, so after Up all current assessor numbers
        ' share Sort 0 until something reorders them.
        AddColumn("dbo.AssessorNumbers", "Sort", Function(c) c.Int(nullable:=False, defaultValue:=0))
    End Sub

    Public Overrides Sub Down()
        DropColumn("dbo.AssessorNumbers", "Sort")
    End Sub
End Class
End Namespace
