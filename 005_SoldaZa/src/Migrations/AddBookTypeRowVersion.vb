' Adds a server-maintained rowversion column to BookTypes so that updates can be checked for
' concurrent changes, and drops it on rollback. The migration also reports one update description
' tagged with RELEASE_VERSION. Entity Framework uses the Id and Target metadata to place and
' record this migration before calling Up or Down.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddBookTypeRowVersion
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddBookTypeRowVersion))
    Private Const RELEASE_VERSION As String = "2021.1.5.0"

    ''' <summary>
    ''' Entity Framework sorts migrations by this Id and stores it in its history table once Up
    ''' succeeds. Changing it makes the migration look unapplied.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202103112106356_2021_1_P5_1"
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

            updates.Add(New DocuProCommon.POCO.DBUpdate("Added RowVersion to BookTypes for concurrency checks", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' SQL Server fills and bumps a rowversion value itself. Existing rows therefore get values
        ' without a default, and the column can be not null from the start.
        AddColumn("dbo.BookTypes", "RowVersion", Function(c) c.Binary(nullable:=False, fixedLength:=True, timestamp:=True, storeType:="rowversion"))
    End Sub

    Public Overrides Sub Down()
        DropColumn("dbo.BookTypes", "RowVersion")
    End Sub
End Class
End Namespace
