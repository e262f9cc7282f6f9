' Adds a required CreatedByUser column to TorrensCertificates, holding a non-Unicode string of at
' most 50 characters, and Down removes it again. The update is reported under release 2019.3.0.0.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _3_6_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Adding CreatedByUser to TorrensCertificates table.", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        Public Overrides Sub Up()
            AddColumn("dbo.TorrensCertificates", "CreatedByUser", Function(c) c.String(nullable:=False, maxLength:=50, unicode:=False))
        End Sub

        Public Overrides Sub Down()
            ' Reverting drops the column together with every user name stored in it.
            DropColumn("dbo.TorrensCertificates", "CreatedByUser")
        End Sub
    End Class
End Namespace
