' Creates the MarriageGenders table and drops it on Down, which also discards every row stored in
' it; UpdateDescriptions reports the change under the shared release version.
Imports System.Data.Entity.Migrations
Imports DocuProCommon
Imports DocuProCommon.POCO

Namespace Migrations
    Public NotInheritable Class _2019_3_4_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public Overrides Sub Up()
            CreateTable(
                "dbo.MarriageGenders",
                Function(c) New With {
                        .MarriageGenderId = c.Int(nullable:=False, identity:=True),
                        .DisplayText = c.String(nullable:=False, maxLength:=50),
                        .ExportValue = c.String(nullable:=False, maxLength:=10, defaultValue:="")
                    }) _
                .PrimaryKey(Function(t) t.MarriageGenderId)
        End Sub

        Public Overrides Sub Down()
            DropTable("dbo.MarriageGenders")
        End Sub

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Added MarriageGenders table.", RELEASE_VERSION)
                }
            End Get
        End Property
    End Class
End Namespace
