' Creates a lookup table of temporary eRecording field types and a table of field values that
' point at it, then seeds one type, 'InternalNotes', with ID 1. Up builds the parent table before
' the child so the foreign key has a table to reference. Down removes the key, the index and the
' tables in reverse order. UpdateDescriptions returns one description tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class CreateTemporaryERecordingFieldTables
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CreateTemporaryERecordingFieldTables))

        Private Const RELEASE_VERSION As String = "2020.1.0.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201910171754025_2020_1_2_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Added table for eRecording document temporary fields.", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The type key is not an identity column, so every type row must be given its ID
            ' explicitly. FieldName holds at most 30 non-Unicode characters.
            CreateTable(
                "dbo.TemporaryERecordingDocumentFieldTypes",
                Function(c) New With
                    {
                        .ERecordingDocTempFieldID = c.Int(nullable:=False),
                        .FieldName = c.String(nullable:=False, maxLength:=30, unicode:=False)
                    }).
                PrimaryKey(Function(t) t.ERecordingDocTempFieldID)

            ' Each value row gets an identity key and references a type through
            ' ERecordingDocTempFieldID. Because of cascadeDelete, deleting a type also deletes its
            ' value rows. ePackageId has no foreign key here, and FieldValue has no maxLength, so
            ' it becomes a max-length non-Unicode column.
            CreateTable(
                "dbo.TemporaryERecordingDocumentFields",
                Function(c) New With
                    {
                        .TemporaryERecordingFieldID = c.Int(nullable:=False, identity:=True),
                        .ePackageId = c.Int(nullable:=False),
                        .ERecordingDocTempFieldID = c.Int(nullable:=False),
                        .SequenceNumber = c.Int(nullable:=False),
                        .FieldValue = c.String(nullable:=False, unicode:=False)
                    }).
                PrimaryKey(Function(t) t.TemporaryERecordingFieldID).
                ForeignKey("dbo.TemporaryERecordingDocumentFieldTypes", Function(t) t.ERecordingDocTempFieldID, cascadeDelete:=True).
                Index(Function(t) t.ERecordingDocTempFieldID)

            ' The values are positional and must match the column order, ERecordingDocTempFieldID
            ' then FieldName. This insert must run after CreateTable.
            Sql("Insert Into TemporaryERecordingDocumentFieldTypes Values(1,'InternalNotes')")

        End Sub

        Public Overrides Sub Down()
            ' The foreign key and its index are dropped before the child table, and the child
            ' table before the parent, because the parent cannot be dropped while it is still
            ' referenced.
            DropForeignKey("dbo.TemporaryERecordingDocumentFields", "ERecordingDocTempFieldID", "dbo.TemporaryERecordingDocumentFieldTypes")
            DropIndex("dbo.TemporaryERecordingDocumentFields", New String() {"ERecordingDocTempFieldID"})
            DropTable("dbo.TemporaryERecordingDocumentFields")
            DropTable("dbo.TemporaryERecordingDocumentFieldTypes")
        End Sub
    End Class
End Namespace
