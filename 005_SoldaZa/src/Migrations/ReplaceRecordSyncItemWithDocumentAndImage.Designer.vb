Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Namespace Migrations
    
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class ReplaceRecordSyncItemWithDocumentAndImage
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate
    
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(ReplaceRecordSyncItemWithDocumentAndImage))
        
        Private Const RELEASE_VERSION As String = "2019.2.0.0"
        Private ReadOnly Property Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201903070004529_2019_2_6_1"
            End Get
        End Property
        
        Private ReadOnly Property Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property
        
        Private ReadOnly Property Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As New List(Of DocuProCommon.POCO.DBUpdate)
                descriptions.Add(New DocuProCommon.POCO.DBUpdate("Added separate document and image fields to record sync queue table", RELEASE_VERSION))
                Return descriptions

            End Get
        End Property

        Public Overrides Sub Up()
            AddColumn("dbo.RecordSyncQueue", "DocumentID", Function(c) c.Int(nullable := False))
            AddColumn("dbo.RecordSyncQueue", "ImageID", Function(c) c.Int())
            DropColumn("dbo.RecordSyncQueue", "ItemID")
        End Sub
        
        Public Overrides Sub Down()
            AddColumn("dbo.RecordSyncQueue", "ItemID", Function(c) c.Int(nullable := False))
            DropColumn("dbo.RecordSyncQueue", "ImageID")
            DropColumn("dbo.RecordSyncQueue", "DocumentID")
        End Sub
    End Class
End Namespace
