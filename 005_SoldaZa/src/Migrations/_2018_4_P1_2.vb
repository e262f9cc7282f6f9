' Adds a ReturnToSelectionName text column to dbo.Documents and drops it again on rollback. Entity
' Framework uses the Id and Target metadata to order and record the step. UpdateDescriptions uses
' the same release label, 2018.4 P1, as _2018_4_P1.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_P1_2
        Inherits DbMigration

        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(_2018_4_P1_2))
        Private Const RELEASE_VERSION As String = "2018.4 P1"

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201810101902350_2018_4_P1_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)

                ' A new single-entry list is built on every read.
                Updates.Add(New DBUpdate("Adding ReturnToSelectionName column to the Documents table.", RELEASE_VERSION))

                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The empty-string default fills existing Documents rows, which lets a NOT NULL column
            ' be added to a table that already holds data.
            AddColumn("dbo.Documents", "ReturnToSelectionName", Function(c) c.String(nullable := False, maxLength := 50, unicode := False, defaultValue := ""))
        End Sub

        Public Overrides Sub Down()
            ' Any stored values are lost when the column is dropped.
            DropColumn("dbo.Documents", "ReturnToSelectionName")
        End Sub
    End Class
End Namespace
