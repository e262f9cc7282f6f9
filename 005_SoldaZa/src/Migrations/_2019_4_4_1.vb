' Declares a migration for release 2019.4.0.0 whose Up and Down make no schema changes. Its only
' effect through IDBUpdate is a single generic update description, built as a new list each time
' UpdateDescriptions is read.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _2019_4_4_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.4.0.0"

        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Internal Update", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()
        End Sub
    End Class
End Namespace
