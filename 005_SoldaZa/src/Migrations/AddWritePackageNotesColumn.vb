' Adds a non-nullable boolean column, WritePackageInternalNotesToDocument, to the WorkflowSchemas
' table and drops it on rollback. Entity Framework orders the migration by its Id and takes the
' model snapshot from the Target resource. UpdateDescriptions supplies a one-line description
' tagged with RELEASE_VERSION.
Imports System.CodeDom.Compiler
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class AddWritePackageNotesColumn
        Inherits DbMigration
        Implements IMigrationMetadata, IDBUpdate

        Private ReadOnly Resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddWritePackageNotesColumn))

        Private Const RELEASE_VERSION As String = "2020.1.0.0"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                Return "201910221457545_2020_1_2_3"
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
                updates.Add(New DBUpdate("Added bit to eRecording schemas for writing ePackage internal notes to document", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' Because the column is non-nullable, Entity Framework's SQL Server generator gives it
            ' a default of the type's zero value. Rows already in WorkflowSchemas therefore start
            ' with false.
            AddColumn("dbo.WorkflowSchemas", "WritePackageInternalNotesToDocument", Function(c) c.Boolean(nullable:=False))
        End Sub

        Public Overrides Sub Down()
            ' Dropping the column discards every stored value. Running Up again brings the column
            ' back with false in all rows.
            DropColumn("dbo.WorkflowSchemas", "WritePackageInternalNotesToDocument")

        End Sub
    End Class
End Namespace
