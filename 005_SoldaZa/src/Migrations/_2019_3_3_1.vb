' Adds a non-nullable ShowNotesTab flag to the Instruments table and removes it again on Down,
' reporting the change under the shared release version.
Imports System.Data.Entity.Migrations
Imports DocuProCommon
Imports DocuProCommon.POCO

Namespace Migrations
    Public NotInheritable Class _2019_3_3_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public Overrides Sub Up()
            ' With a default of True, every instrument already in the table starts with the flag
            ' set.
            AddColumn("dbo.Instruments", "ShowNotesTab", Function(c) c.Boolean(nullable:=False, defaultValue:=True))
        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.Instruments", "ShowNotesTab")
        End Sub

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Added ShowNotesTab field to Instruments table.", RELEASE_VERSION)
                }
            End Get
        End Property
    End Class
End Namespace
