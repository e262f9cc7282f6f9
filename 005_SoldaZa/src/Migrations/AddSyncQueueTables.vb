' Entity Framework migration that adds a queue table for iDoc Sync records plus three lookup
' tables (actions, item types, processes), and removes all four on rollback. Each queue row points
' at one row in each lookup table through a foreign key. UpdateDescriptions exposes one
' human-readable entry for this change through IDBUpdate.
Imports System.Data.Entity.Migrations
Imports DocuProCommon

Namespace Migrations
    Public Partial Class AddSyncQueueTables
        Inherits DbMigration
        Implements IDBUpdate
        ''' <summary>
        ''' Version label attached to the description entry below.
        ''' </summary>
        Const RELEASE_VERSION As String = "2019.2.0.0"

        ''' <summary>
        ''' Builds a fresh one-item list on every read, pairing the change text with
        ''' RELEASE_VERSION.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim list As New List(Of DocuProCommon.POCO.DBUpdate) From {
                    New DocuProCommon.POCO.DBUpdate("Added identity and queue tables for iDoc Sync plugin.", RELEASE_VERSION)
                }
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Creates the queue table, then the three lookup tables it references.
        ''' </summary>
        Public Overrides Sub Up()
            ' RecordSyncID is server-numbered, DateTimeStamp is filled by GETDATE() when an insert
            ' omits it, and LastCheckedDate stays null until set; each foreign-key column also
            ' gets an index.
            CreateTable(
                        "dbo.RecordSyncQueue",
                        Function(c) New With
                            {
                            .RecordSyncID = c.Int(nullable:=False, identity:=True),
                            .ItemID = c.Int(nullable:=False),
                            .TypeID = c.Int(nullable:=False),
                            .ActionID = c.Int(nullable:=False),
                            .ProcessID = c.Int(nullable:=False),
                            .DateTimeStamp = c.DateTime(nullable:=False, defaultValueSql:="GETDATE()"),
                            .LastCheckedDate = c.DateTime()
                        }) _
                .PrimaryKey(Function(t) t.RecordSyncID) _
                .ForeignKey("dbo.SyncActions", Function(t) t.ActionID) _
                .ForeignKey("dbo.SyncItemTypes", Function(t) t.TypeID) _
                .ForeignKey("dbo.SyncProcesses", Function(t) t.ProcessID) _
                .Index(Function(t) t.TypeID) _
                .Index(Function(t) t.ActionID) _
                .Index(Function(t) t.ProcessID)

            ' ActionID is not an identity column, so action rows must be inserted with explicit
            ' IDs before queue rows can use them.
            CreateTable(
                        "dbo.SyncActions",
                        Function(c) New With
                            {
                                .ActionID = c.Int(nullable:=False),
                                .ActionDescription = c.String(nullable:=False, maxLength:=50)
                        }) _
                    .PrimaryKey(Function(t) t.ActionID)

            ' Type IDs, like action IDs, are supplied by the caller rather than generated.
            CreateTable(
                        "dbo.SyncItemTypes",
                        Function(c) New With
                            {
                                .TypeID = c.Int(nullable:=False),
                                .TypeName = c.String(nullable:=False, maxLength:=50)
                        }) _
                    .PrimaryKey(Function(t) t.TypeID)

            ' Process IDs are also caller-supplied keys for the queue's ProcessID column.
            CreateTable(
                        "dbo.SyncProcesses",
                        Function(c) New With
                            {
                                .ProcessID = c.Int(nullable:=False),
                                .Name = c.String(nullable:=False, maxLength:=50)
                        }) _
                    .PrimaryKey(Function(t) t.ProcessID)

        End Sub

        ''' <summary>
        ''' Undoes Up: constraints first, then indexes, then tables.
        ''' </summary>
        Public Overrides Sub Down()
            ' Foreign keys are dropped first because SQL Server will not drop a table that a
            ' foreign key still references.
            DropForeignKey("dbo.RecordSyncQueue", "ProcessID", "dbo.SyncProcesses")
            DropForeignKey("dbo.RecordSyncQueue", "TypeID", "dbo.SyncItemTypes")
            DropForeignKey("dbo.RecordSyncQueue", "ActionID", "dbo.SyncActions")
            ' Removes the three indexes Up placed on the foreign-key columns.
            DropIndex("dbo.RecordSyncQueue", New String() {"ProcessID"})
            DropIndex("dbo.RecordSyncQueue", New String() {"ActionID"})
            DropIndex("dbo.RecordSyncQueue", New String() {"TypeID"})
            DropTable("dbo.SyncProcesses")
            DropTable("dbo.SyncItemTypes")
            DropTable("dbo.SyncActions")
            ' The queue table's constraints are already gone by this point.
            DropTable("dbo.RecordSyncQueue")
        End Sub
    End Class
End Namespace
