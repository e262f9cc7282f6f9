' Adds a required AllowSpanMultipleBooks flag to BookTypes and drops it on rollback. The migration
' reports a single update description tagged with RELEASE_VERSION. Entity Framework reads the Id
' and Target metadata to order and record it.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddBookTypeSpanMultipleBooks
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddBookTypeSpanMultipleBooks))
    Private Const RELEASE_VERSION As String = "2021.1.0.0"

    ''' <summary>
    ''' Entity Framework orders this migration among the others by this Id and records it as
    ''' applied.
    ''' </summary>
    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202012072050443_2021_1_6_0"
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


    ''' <summary>
    ''' Builds a new one-item list on every read, pairing the description text with RELEASE_VERSION.
    ''' </summary>
    Public ReadOnly Property UpdateDescriptions() As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim updates As New List(Of DocuProCommon.POCO.DBUpdate)

            updates.Add(New DocuProCommon.POCO.DBUpdate("Updated book types with new span multiple books option", RELEASE_VERSION))

            Return updates
        End Get
    End Property


    Public Overrides Sub Up()
        ' The column is declared not nullable, so every BookTypes row, old or new, must hold true
        ' or false once Up has run.
        AddColumn("dbo.BookTypes", "AllowSpanMultipleBooks", Function(c) c.Boolean(nullable:=False))
    End Sub

    Public Overrides Sub Down()
        ' Dropping the column discards every stored flag. Running Up again does not bring them
        ' back.
        DropColumn("dbo.BookTypes", "AllowSpanMultipleBooks")
    End Sub
End Class
End Namespace
