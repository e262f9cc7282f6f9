' Defines an Entity Framework migration that creates the ErrorLogs table; Down drops the table
' again, which discards every logged row. UpdateDescriptions reports the change under one release
' string.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_4_7
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager

        Private Const RELEASE_VERSION As String = "2017.4.7.0"

        Public Sub New()
            Resources = New ResourceManager(GetType(_2017_4_7))
        End Sub

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework orders and records migrations by this Id, so it must stay fixed
                ' once applied.
                Return "201709272219421_2017_4_7"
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
                updates.Add(New DBUpdate("Adding ErrorLogs Table", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' ErrorLogId is a 64-bit identity. UserName is non-Unicode and capped at 20
            ' characters, so longer names fail on insert. StackTrace has no maxLength, so it maps
            ' to a max-length column. DateStamp uses the SQL 'date' type, so only the day is kept
            ' and the time of day is dropped.
            CreateTable(
                "dbo.ErrorLogs",
                Function(c) New With
                    {
                        .ErrorLogId = c.Long(nullable:=False, identity:=True),
                        .UserName = c.String(nullable:=False, maxLength:=20, unicode:=False),
                        .StackTrace = c.String(nullable:=False, unicode:=False),
                        .DateStamp = c.DateTime(nullable:=False, storeType:="date")
                    }) _
                .PrimaryKey(Function(t) t.ErrorLogId)
        End Sub

        Public Overrides Sub Down()
            DropTable("dbo.ErrorLogs")
        End Sub

    End Class
End Namespace
