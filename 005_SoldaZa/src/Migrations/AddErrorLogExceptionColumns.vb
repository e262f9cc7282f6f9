' Extends ErrorLogs with two required non-Unicode columns for an exception's type and message, and
' removes them in reverse order on rollback. The migration also reports one update description
' tagged with RELEASE_VERSION. Entity Framework reads the Id and Target metadata to order and
' record the migration, then runs Up or Down.
Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class AddErrorLogExceptionColumns
    Inherits System.Data.Entity.Migrations.DbMigration
    Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
    Implements IDBUpdate

    ''' <summary>
    ''' Resource lookup keyed to this class. The Target getter reads its "Target" entry.
    ''' </summary>
    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(AddErrorLogExceptionColumns))
    Private Const RELEASE_VERSION As String = "2020.4.0.0"

    Private ReadOnly Property IMigrationMetadataId As String Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata.Id
        Get
            Return "202006292249108_2020_4_1_2"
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

            updates.Add(New DocuProCommon.POCO.DBUpdate("Updated error logs to include exception type and message", RELEASE_VERSION))

            Return updates
        End Get
    End Property

    Public Overrides Sub Up()
        ' The empty-string default lets a not-null column be added to a table that already has
        ' rows. Those rows receive '', and the type is capped at 1024 characters.
        AddColumn("dbo.ErrorLogs", "ExceptionType", Function(c) c.String(nullable:=False, maxLength:=1024, unicode:=False, defaultValue:=""))
        ' No maxLength is given, so the message column has no length cap. It also defaults to ''
        ' for rows that already exist.
        AddColumn("dbo.ErrorLogs", "ExceptionMessage", Function(c) c.String(nullable:=False, unicode:=False, defaultValue:=""))
    End Sub

    Public Overrides Sub Down()
        ' The columns are dropped in the reverse of the order in which Up added them.
        DropColumn("dbo.ErrorLogs", "ExceptionMessage")
        DropColumn("dbo.ErrorLogs", "ExceptionType")
    End Sub
End Class
End Namespace
