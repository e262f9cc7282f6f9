' Adds a required Boolean HelperSameDocumentAsParent column to dbo.WorkflowSchemas as an Entity
' Framework migration, listed for IDBUpdate under RELEASE_VERSION; Down removes it again.
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Public Partial NotInheritable Class WorkflowSchemaHelperColumnMigration
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2018.1.4.0"

        Public ReadOnly Property UpdateDescriptions As System.Collections.Generic.List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim lst As New List(Of DBUpdate)
                lst.Add(New DBUpdate("Adding HelperSameDocumentAsParent column to WorkflowSchemas", RELEASE_VERSION))
                Return lst
            End Get
        End Property

        Public Overrides Sub Up()
            ' The False default fills the new column in existing rows, which a non-nullable column
            ' added to a table that already has data needs.
            AddColumn("dbo.WorkflowSchemas", "HelperSameDocumentAsParent", Function(c) c.[Boolean](nullable:=False, defaultValue:=False))
        End Sub
        
        Public Overrides Sub Down()
            ' Dropping the column discards any values stored in it since Up ran.
            DropColumn("dbo.WorkflowSchemas", "HelperSameDocumentAsParent")
        End Sub
    End Class
End Namespace
