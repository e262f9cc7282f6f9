' Entity Framework 6 migration that adds a required non-Unicode ResponseMessage column to
' dbo.RecordSyncQueue and caps three existing string columns at fixed lengths. Down reverses each
' step in the opposite order. EF reads the Id and Target metadata to place the migration and
' compare models. The IDBUpdate list reports the change under the release version.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class RecordSyncQueueResponseMigration
        Inherits DbMigration
        Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
        Implements IDBUpdate


        ''' <summary>
        ''' Reads this class's companion resources; only the "Target" entry is used, as the stored
        ''' model snapshot.
        ''' </summary>
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(RecordSyncQueueResponseMigration))

        Private Const RELEASE_VERSION As String = "2019.3.0.0"

        ''' <summary>
        ''' A fresh one-entry list is built on every read, so a caller that changes it affects no
        ''' later reader.
        ''' </summary>
        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From
                    {
                        New DBUpdate("Added column for record sync service response and changed lengths of recordsyncqueue string fields.", RELEASE_VERSION)
                    }
            End Get
        End Property

        ''' <summary>
        ''' EF orders migrations by this timestamp-prefixed Id, so this migration runs before
        ''' WorkflowTaskOptionsUpdateMigration.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements Infrastructure.IMigrationMetadata.Id
            Get
                Return "201905281728572_2019_3_5_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements Infrastructure.IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements Infrastructure.IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public Overrides Sub Up()
            AddColumn("dbo.RecordSyncQueue", "ResponseMessage", Function(c) c.String(nullable:=False, unicode:=False))
            ' Rows whose DocumentNumber is longer than 20 characters must fit the new limit, or
            ' the ALTER cannot keep their data.
            AlterColumn("dbo.RecordSyncQueue", "DocumentNumber", Function(c) c.String(nullable:=False, maxLength:=20, unicode:=False))
            AlterColumn("dbo.RecordSyncQueue", "ImageFileName", Function(c) c.String(nullable:=False, maxLength:=30, unicode:=False))
            AlterColumn("dbo.RecordSyncQueue", "ImageRelativePath", Function(c) c.String(nullable:=False, maxLength:=30, unicode:=False))
        End Sub

        Public Overrides Sub Down()
            ' Removes the max length and non-Unicode settings from each column, then drops
            ' ResponseMessage last, mirroring Up.
            AlterColumn("dbo.RecordSyncQueue", "ImageRelativePath", Function(c) c.String(nullable:=False))
            AlterColumn("dbo.RecordSyncQueue", "ImageFileName", Function(c) c.String(nullable:=False))
            AlterColumn("dbo.RecordSyncQueue", "DocumentNumber", Function(c) c.String(nullable:=False))
            DropColumn("dbo.RecordSyncQueue", "ResponseMessage")
        End Sub
    End Class
End Namespace
