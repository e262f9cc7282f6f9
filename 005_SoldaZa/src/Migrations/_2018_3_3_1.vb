' Adds a required SelectionName column to Customers, a non-Unicode string of up to 100 characters,
' and drops it on Down. One update description, tagged with RELEASE_VERSION, is exposed through
' IDBUpdate.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_3_3_1
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As New ResourceManager(GetType(_2018_3_3_1))

        Private Const RELEASE_VERSION As String = "2018.3.3.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201804301651380_2018_3_3_1"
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
                ' A new list is created on each read, holding one description paired with
                ' RELEASE_VERSION.
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Add SelectionName to Customers table and populate.", RELEASE_VERSION)
                }
            End Get
        End Property

        Public Overrides Sub Up()
            ' On SQL Server this maps to varchar(100) NOT NULL, so any later write longer than 100
            ' characters fails.
            AddColumn("dbo.Customers", "SelectionName", Function(c) c.String(nullable:=False, maxLength:=100, unicode:=False))

        End Sub

        Public Overrides Sub Down()
            ' Dropping the column discards all stored selection names, and running Up again does
            ' not restore them.
            DropColumn("dbo.Customers", "SelectionName")
        End Sub
    End Class

End Namespace
