' Widens the Notes column of TitleLiens to 256 characters and narrows it back to 80 on rollback.
' The migration also reports one update description tagged with RELEASE_VERSION. Entity Framework
' uses the Id and Target metadata to order and record it.
Imports System.Data.Entity.Migrations

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class TitleLienNotesLengthTo256
    Inherits DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    ''' <summary>
    ''' Resource lookup for this class. Only the "Target" entry is read.
    ''' </summary>
    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(TitleLienNotesLengthTo256))
    Private Const RELEASE_VERSION As String = "2020.3.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202004231921091_2020_3_3_1"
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

            updates.Add(New DocuProCommon.POCO.DBUpdate("Updated length of title lien notes length to 256.", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' The column is redefined with Entity Framework's default string settings plus a
        ' 256-character limit. Existing notes, which were limited to 80 characters, fit unchanged.
        AlterColumn("dbo.TitleLiens", "Notes", Function(c) c.String(maxLength:=256))
    End Sub

    Public Overrides Sub Down()
        ' Narrowing back to 80 fails if any note saved after Up is longer than that. For example,
        ' a single 200-character note blocks the rollback.
        AlterColumn("dbo.TitleLiens", "Notes", Function(c) c.String(maxLength:=80))
    End Sub

End Class
End Namespace
