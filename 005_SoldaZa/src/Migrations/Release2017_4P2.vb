' Reports one update description, for adding the My Workflow Statistics report to the Find It
' widget, under the 2017.4 P2 label through IDBUpdate.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class Release2017_4P2
        Inherits DbMigration
        Implements IDBUpdate

        Private Const PATCH_VERSION As String = "2017.4 P2"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' A fresh list is returned on each read.
                Dim updates As New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding My Workflow Statistics report to the Find It widget", PATCH_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()

        End Sub
    End Class

End Namespace
