' Widens ten string columns of the Titles table to a 50-character limit as an Entity Framework
' code-based migration, and restores their earlier limits of 20 to 40 characters on rollback. The
' migration metadata supplies the id that orders this step among other migrations and reads the
' target model snapshot from the class's resources. A second interface gives a readable
' description tagged with the release constant, so the applied database update can be listed.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Namespace Migrations
<GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
Public NotInheritable Class TitleFieldLengthsMigration
    Inherits DbMigration
    Implements IMigrationMetadata, IDBUpdate

    ''' <summary>
    ''' Looks up the resource file compiled with this class by its type name; the Target property
    ''' reads from it.
    ''' </summary>
    Private ReadOnly Resources As New ResourceManager(GetType(TitleFieldLengthsMigration))

    Const RELEASE_VERSION As String = "2019.1 P4"

    Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
        Get
            ' Migrations are sorted by this id and it is stored in the migration history, so
            ' changing it makes the step look unapplied.
            Return "201902132019119_2019_1_P4_1"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
        Get
            ' No source model snapshot is supplied with this migration.
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property

    Public ReadOnly Property UpdateDescriptions() As List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            ' A new list is built on every read, holding one entry.
            Dim dbScriptDescriptions = New List(Of DocuProCommon.POCO.DBUpdate)
            dbScriptDescriptions.Add(New DocuProCommon.POCO.DBUpdate("Increased character limit for fields in Titles table.", RELEASE_VERSION))

            Return dbScriptDescriptions
        End Get
    End Property

    Public Overrides Sub Up()
        ' Every listed column gets the same limit, whatever its old length was.
        AlterColumn("dbo.Titles", "SellerName", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "SellerAddress1", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "SellerAddress2", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "SellerCity", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "ReturnToName", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "ReturnToAddress1", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "ReturnToAddress2", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "ReturnToAddress3", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "ReturnToCity", Function(c) c.String(maxLength:=50))
        AlterColumn("dbo.Titles", "SellerName2", Function(c) c.String(maxLength:=50))
    End Sub
    
    ''' <summary>
    ''' Reverses the columns in the opposite order to Up; shortening a column may be rejected if a
    ''' stored value is longer, for example a 35-character SellerCity against the restored limit of
    ''' 20.
    ''' </summary>
    Public Overrides Sub Down()
        AlterColumn("dbo.Titles", "SellerName2", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "ReturnToCity", Function(c) c.String(maxLength:=30))
        AlterColumn("dbo.Titles", "ReturnToAddress3", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "ReturnToAddress2", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "ReturnToAddress1", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "ReturnToName", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "SellerCity", Function(c) c.String(maxLength:=20))
        AlterColumn("dbo.Titles", "SellerAddress2", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "SellerAddress1", Function(c) c.String(maxLength:=40))
        AlterColumn("dbo.Titles", "SellerName", Function(c) c.String(maxLength:=40))
    End Sub
End Class
End Namespace
