' Defines an Entity Framework 6 migration that adds a nullable LastModifiedDateTime column to the
' HistoricalIndexImages and HistoricalIndexListings tables, and drops both columns in Down. Its Id
' sorts before AddHistoricalIndexRecordSyncQueue's, so EF applies it first when both are pending.
' UpdateDescriptions reports one description under RELEASE_VERSION.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports SoldaZa.Migrations
Imports DocuProCommon.POCO


Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddLastModifiedDateTimeToHistoricalIndex
            Inherits DbMigration
        Implements Infrastructure.IMigrationMetadata
Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddLastModifiedDateTimeToHistoricalIndex))



    Private Const RELEASE_VERSION As String = "2021.2.0.0"
    Public ReadOnly Property UpdateDescriptions As System.Collections.Generic.List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim lst As New List(Of DBUpdate)
            lst.Add(New DBUpdate("Added LastModifiedDateTime to Historical Index tables." , RELEASE_VERSION))
            Return lst
        End Get

    End Property
    Public Overrides Sub Up()
        ' c.DateTime() with no arguments leaves the column nullable, so existing rows take it
        ' without needing a default value.
        AddColumn("dbo.HistoricalIndexImages", "LastModifiedDateTime", Function(c) c.DateTime())
        AddColumn("dbo.HistoricalIndexListings", "LastModifiedDateTime", Function(c) c.DateTime())
    End Sub
    
    Public Overrides Sub Down()
        ' Drops the columns in the reverse of the order Up added them.
        DropColumn("dbo.HistoricalIndexListings", "LastModifiedDateTime")
        DropColumn("dbo.HistoricalIndexImages", "LastModifiedDateTime")
    End Sub

    Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
        Get
            Return "202102250248028_2021_2_4_2"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
        Get
            ' Loads this migration's model snapshot from the embedded "Target" resource.
            Return Resources.GetString("Target")
        End Get
    End Property
End Class

End Namespace
