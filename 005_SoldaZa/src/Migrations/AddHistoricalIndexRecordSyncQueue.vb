' Defines an Entity Framework 6 migration that creates the HistoricalIndexRecordSyncQueue table,
' with foreign keys to SyncActions, SyncItemTypes and SyncProcesses and an index on each of those
' key columns. Up builds the table, and Down removes it by undoing Up's objects in reverse. The
' IMigrationMetadata members give EF the Id it orders and records the migration by, plus the
' stored model snapshot. UpdateDescriptions reports a one-line description tagged with
' RELEASE_VERSION through IDBUpdate.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports SoldaZa.Migrations
Imports DocuProCommon.POCO


Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddHistoricalIndexRecordSyncQueue
            Inherits DbMigration
        Implements Infrastructure.IMigrationMetadata
Implements IDBUpdate

    ''' <summary>
    ''' Reads resources embedded under this class's type name, which is where the Target getter
    ''' finds its model snapshot.
    ''' </summary>
    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddHistoricalIndexRecordSyncQueue))

    Private Const RELEASE_VERSION As String = "2021.2.0.0"
    Public ReadOnly Property UpdateDescriptions As System.Collections.Generic.List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            ' Each read builds a new list holding one entry, so a caller that changes it does not
            ' affect later reads.
            Dim lst As New List(Of DBUpdate)
            lst.Add(New DBUpdate("Added sync table for Historical Index." , RELEASE_VERSION))
            Return lst
        End Get

    End Property

    Public Overrides Sub Up()
        ' HistoricalIndexImageID and LastCheckedDate keep the nullable default of c.Int() and
        ' c.DateTime(). HistoricalIndexListingID is required but gets no foreign key. SQL Server
        ' fills DateTimeStamp with GETDATE() when an insert omits it.
        CreateTable(
            "dbo.HistoricalIndexRecordSyncQueue",
            Function(c) New With
                {
                    .RecordSyncID = c.Int(nullable := False, identity := True),
                    .HistoricalIndexListingID = c.Int(nullable := False),
                    .HistoricalIndexImageID = c.Int(),
                    .TypeID = c.Int(nullable := False),
                    .ActionID = c.Int(nullable := False),
                    .ProcessID = c.Int(nullable := False),
                    .DateTimeStamp = c.DateTime(nullable := False, defaultValueSql := "GETDATE()"),
                    .LastCheckedDate = c.DateTime(),
                    .ResponseMessage = c.String(nullable := False, maxLength := 8000, unicode := False)
                }) _
            .PrimaryKey(Function(t) t.RecordSyncID) _
            .ForeignKey("dbo.SyncActions", Function(t) t.ActionID) _
            .ForeignKey("dbo.SyncItemTypes", Function(t) t.TypeID) _
            .ForeignKey("dbo.SyncProcesses", Function(t) t.ProcessID) _
            .Index(Function(t) t.TypeID) _
            .Index(Function(t) t.ActionID) _
            .Index(Function(t) t.ProcessID)
    End Sub
    
    Public Overrides Sub Down()
        ' Foreign keys go first, then the indexes on their columns, then the table itself.
        DropForeignKey("dbo.HistoricalIndexRecordSyncQueue", "ProcessID", "dbo.SyncProcesses")
        DropForeignKey("dbo.HistoricalIndexRecordSyncQueue", "TypeID", "dbo.SyncItemTypes")
        DropForeignKey("dbo.HistoricalIndexRecordSyncQueue", "ActionID", "dbo.SyncActions")
        DropIndex("dbo.HistoricalIndexRecordSyncQueue", New String() { "ProcessID" })
        DropIndex("dbo.HistoricalIndexRecordSyncQueue", New String() { "ActionID" })
        DropIndex("dbo.HistoricalIndexRecordSyncQueue", New String() { "TypeID" })
        DropTable("dbo.HistoricalIndexRecordSyncQueue")
    End Sub
    Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
        Get
            ' EF sorts migrations by this Id and stores it in the migration history, so changing
            ' it makes the migration look unapplied.
            Return "202103010633503_2021_2_4_3"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
        Get
            ' Returns the model snapshot stored under the "Target" resource key, which EF keeps as
            ' the model state after this migration.
            Return Resources.GetString("Target")
        End Get
    End Property
End Class

End Namespace
