' Extends the RecordSyncQueue table with three image columns: a page number, plus two non-nullable
' strings for the file name and relative path. Up adds the columns and Down removes them.
' UpdateDescriptions reports one change, tagged with the shared release version.
Imports System.Data.Entity.Migrations
Imports DocuProCommon
Imports DocuProCommon.POCO

Namespace Migrations
    Public NotInheritable Class _2019_3_2_2
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public Overrides Sub Up()
            AddColumn("dbo.RecordSyncQueue", "ImagePageNumber", Function(c) c.Int(nullable:=False))
            ' Existing rows get an empty string here, so the non-nullable column can be added to a
            ' table that already holds data.
            AddColumn("dbo.RecordSyncQueue", "ImageFileName", Function(c) c.String(nullable:=False, defaultValue:=""))
            AddColumn("dbo.RecordSyncQueue", "ImageRelativePath", Function(c) c.String(nullable:=False, defaultValue:=""))
        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.RecordSyncQueue", "ImageRelativePath")
            DropColumn("dbo.RecordSyncQueue", "ImageFileName")
            DropColumn("dbo.RecordSyncQueue", "ImagePageNumber")
        End Sub

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Added image fields to recordSyncQueue table.", RELEASE_VERSION)
                }
            End Get
        End Property
    End Class
End Namespace
