' Adds two government-to-government columns to ePackage and seeds the next_G2G_package_number
' option. It reports three descriptions under the same 2018.1.2.0 label that Release2018_1_2 uses.
' Down drops both columns and removes the option.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class Release2018_1_2_2
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION As String = "2018.1.2.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding IsGovToGov column to ePackage", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding GovToGovePackageFileName column to ePackage", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding next_G2G_package_number option", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' The False default fills existing rows, so the NOT NULL column can be added to a
            ' table that already has data.
            AddColumn("dbo.ePackage", "IsGovToGov", Function(c) c.Boolean(nullable:=False, defaultValue:=False))
            ' The empty-string default fills existing rows so this NOT NULL column can be added.
            AddColumn("dbo.ePackage", "GovToGovePackageFileName", Function(c) c.String(nullable:=False, maxLength:=100, unicode:=False, defaultValue:=String.Empty))
            ' Seeds the counter as a six-digit zero-padded string, with DeptID and UserID both 0.
            Sql("INSERT INTO OPTIONS (DeptID, UserID, OptionKey, OptionValue) VALUES (0, 0, 'next_G2G_package_number', '000001')")
        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.ePackage", "GovToGovePackageFileName")
            DropColumn("dbo.ePackage", "IsGovToGov")
            ' Removes every row with this key, whatever its DeptID or UserID.
            Sql("DELETE FROM Options WHERE OptionKey = 'next_G2G_package_number'")
        End Sub
    End Class
End Namespace
