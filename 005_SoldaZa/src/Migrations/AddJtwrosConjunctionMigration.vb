' Adds a required, non-Unicode JTWROSConjunction text column of at most 7 characters to Titles,
' and drops it on rollback. One description entry is exposed for the update listing.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class AddJtwrosConjunctionMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2019.4.0.0"
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("Added field for JTWROS conjuction.", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Public Overrides Sub Up()
            AddColumn("dbo.Titles", "JTWROSConjunction", Function(c) c.String(nullable:=False, maxLength:=7, unicode:=False))
        End Sub

        Public Overrides Sub Down()
            ' Dropping the column discards any values stored in it, and nothing is copied
            ' elsewhere first.
            DropColumn("dbo.Titles", "JTWROSConjunction")
        End Sub

    End Class
End Namespace
