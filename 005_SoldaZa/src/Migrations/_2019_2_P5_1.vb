' Defines a migration whose Up and Down contain no database operations, so applying or reverting
' it leaves the schema as it was. Its only output is one update description for release
' 2019.2.0.0, exposed through IDBUpdate.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _2019_2_P5_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.2.0.0"

        Public ReadOnly Property UpdateDescriptions() As System.Collections.Generic.List(Of DocuProCommon.POCO.DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Fixing issue with export profiles migration", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()
        End Sub
    End Class
End Namespace
