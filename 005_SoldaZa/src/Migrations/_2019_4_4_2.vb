' Changes the ExportValue column of MarriageEndReasons and MarriageRaces from a non-Unicode string
' of up to 50 characters to a nullable integer. It reports one description for release 2019.4.0.0.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _2019_4_4_2
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.4.0.0"

        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("MO Marriage License Updates", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' Altering the type makes SQL Server convert the values already stored, so any
            ' ExportValue that is not numeric text makes this step fail.
            AlterColumn("dbo.MarriageEndReasons", "ExportValue", Function(c) c.Int())
            AlterColumn("dbo.MarriageRaces", "ExportValue", Function(c) c.Int())
        End Sub

        Public Overrides Sub Down()
            AlterColumn("dbo.MarriageRaces", "ExportValue", Function(c) c.String(maxLength:=50, unicode:=False))
            AlterColumn("dbo.MarriageEndReasons", "ExportValue", Function(c) c.String(maxLength:=50, unicode:=False))
        End Sub
    End Class
End Namespace
