' Adds a Password column to Customers and a SelfCheckout flag to PrintQueue, describes both
' changes under the 2018.1.2.0 label, and Down drops them in reverse order.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class Release2018_1_2
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION As String = "2018.1.2.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding Password column to Customers", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding SelfCheckout column to PrintQueue", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' With no nullable setting the column allows nulls, so existing rows simply get null
            ' in this Unicode string of up to 32 characters.
            AddColumn("dbo.Customers", "Password", Function(c) c.String(maxLength:=32))
            ' The False default lets this NOT NULL column be added to rows that already exist,
            ' which all start as False.
            AddColumn("dbo.PrintQueue", "SelfCheckout", Function(c) c.Boolean(nullable:=False, defaultValue:=False))
        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.PrintQueue", "SelfCheckout")
            DropColumn("dbo.Customers", "Password")
        End Sub
    End Class
End Namespace
