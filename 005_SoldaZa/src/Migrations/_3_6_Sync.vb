' Declares an empty migration that changes no schema in either direction. Its only output is one
' update description, a sync entry for release 2019.3.0.0, returned through IDBUpdate.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _3_6_Sync
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Sync for 2019.3.", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()
        End Sub
    End Class
End Namespace
