' Adds two required columns, MaxDotNet and ShellVersion, to WorkstationDetails and removes them
' again on Down. Each is a non-Unicode string of at most 15 characters that may not be null. One
' update description, tagged with RELEASE_VERSION, is exposed through IDBUpdate.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2018_1_P3
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_1_P3))

        Private Const RELEASE_VERSION As String = "2018.1.5.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' This Id differs from _2018_1_5_2's only in the last digit and sorts after it.
                Return "201801031702365_2018_1_P3"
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
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Adding additional fields to the WorkstationDetails table.", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()
            ' With unicode False and maxLength 15, SQL Server maps the column to varchar(15), so
            ' writing a value longer than 15 characters fails.
            AddColumn("dbo.WorkstationDetails", "MaxDotNet", Function(c) c.String(nullable:=False, maxLength:=15, unicode:=False))
            AddColumn("dbo.WorkstationDetails", "ShellVersion", Function(c) c.String(nullable:=False, maxLength:=15, unicode:=False))
        End Sub

        Public Overrides Sub Down()
            ' Columns are dropped in the reverse order of Up. The two are independent, so the
            ' order only mirrors it.
            DropColumn("dbo.WorkstationDetails", "ShellVersion")
            DropColumn("dbo.WorkstationDetails", "MaxDotNet")
        End Sub
    End Class

End Namespace
