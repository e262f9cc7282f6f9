' Reshapes the RecordSyncQueue table so that a queued record stores a department name as text
' instead of a foreign key to Departments, and drops the instrument and image columns. Up removes
' the constraint and index before the columns they depend on. Down puts the columns back first and
' then rebuilds the index and the cascade-delete foreign key, reversing that order.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _2019_3_5_4
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public ReadOnly Property UpdateDescriptions() As System.Collections.Generic.List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Updated RecordSyncQueue table for changes to work with LastModDate.", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The foreign key and its index have to go first, because SQL Server refuses to drop a
            ' column that a constraint or index still references.
            DropForeignKey("dbo.RecordSyncQueue", "DepartmentID", "dbo.Departments")
            DropIndex("dbo.RecordSyncQueue", New String() {"DepartmentID"})
            AddColumn("dbo.RecordSyncQueue", "DepartmentName", Function(c) c.String())
            DropColumn("dbo.RecordSyncQueue", "DepartmentID")
            DropColumn("dbo.RecordSyncQueue", "InstrumentId")
            DropColumn("dbo.RecordSyncQueue", "ImagePageNumber")
            DropColumn("dbo.RecordSyncQueue", "ImageFileName")
            DropColumn("dbo.RecordSyncQueue", "ImageRelativePath")
        End Sub

        Public Overrides Sub Down()
            ' Down restores only the shape of the columns; the values that Up discarded are not
            ' copied back, and anything stored in DepartmentName is lost.
            AddColumn("dbo.RecordSyncQueue", "ImageRelativePath", Function(c) c.String(nullable:=False, maxLength:=30, unicode:=False))
            AddColumn("dbo.RecordSyncQueue", "ImageFileName", Function(c) c.String(nullable:=False, maxLength:=30, unicode:=False))
            AddColumn("dbo.RecordSyncQueue", "ImagePageNumber", Function(c) c.Int())
            AddColumn("dbo.RecordSyncQueue", "InstrumentId", Function(c) c.Int(nullable:=False))
            AddColumn("dbo.RecordSyncQueue", "DepartmentID", Function(c) c.Int(nullable:=False))
            DropColumn("dbo.RecordSyncQueue", "DepartmentName")
            ' The index and foreign key can only be recreated once DepartmentID exists again; with
            ' cascadeDelete, deleting a Departments row also deletes its queued records.
            CreateIndex("dbo.RecordSyncQueue", "DepartmentID")
            AddForeignKey("dbo.RecordSyncQueue", "DepartmentID", "dbo.Departments", "DeptID", cascadeDelete:=True)
        End Sub
    End Class
End Namespace
