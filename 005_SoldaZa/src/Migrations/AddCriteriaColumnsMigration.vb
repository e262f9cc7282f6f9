' Adds three book-and-page criteria columns to ReturnValidationBatches and removes them again on
' rollback. UpdateDescriptions supplies a one-line description that is paired with the release
' constant.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class AddCriteriaColumnsMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2020.1.0.0"
        ''' <summary>
        ''' A fresh list holding one DBUpdate is built on every read, so callers never share an
        ''' instance.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("Updated return and validate batch table with book and page fields", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Public Overrides Sub Up()
            ' Each column is required, non-Unicode varchar text rather than a number: the book
            ' allows up to 30 characters and each page bound up to 10.
            AddColumn("dbo.ReturnValidationBatches", "CriteriaBook", Function(c) c.String(nullable:=False, maxLength:=30, unicode:=False))
            AddColumn("dbo.ReturnValidationBatches", "CriteriaStartPage", Function(c) c.String(nullable:=False, maxLength:=10, unicode:=False))
            AddColumn("dbo.ReturnValidationBatches", "CriteriaEndPage", Function(c) c.String(nullable:=False, maxLength:=10, unicode:=False))

        End Sub
        
        Public Overrides Sub Down()
            ' Columns are dropped in the reverse of the order Up added them.
            DropColumn("dbo.ReturnValidationBatches", "CriteriaEndPage")
            DropColumn("dbo.ReturnValidationBatches", "CriteriaStartPage")
            DropColumn("dbo.ReturnValidationBatches", "CriteriaBook")
        End Sub
        
    End Class
End Namespace
