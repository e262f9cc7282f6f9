' Adds three columns to MenuItems and two to ErrorLogs, retypes ErrorLogs.DateStamp, and reports
' five matching update descriptions under the patch label through IDBUpdate. Down undoes the
' column changes in reverse order. It also deletes the 8_5x11_Title report definition and its
' sub-definitions.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class Release2017_4P1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const PATCH_VERSION As String = "2017.4 P1"

        ''' <summary>
        ''' A new list is built on every read, so a caller can change the one it gets without
        ''' affecting later reads.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)
                updates.Add(New DBUpdate("Adding LookupDisplayText column to MenuItems", PATCH_VERSION))
                updates.Add(New DBUpdate("Adding OfficeState column to MenuItems", PATCH_VERSION))
                updates.Add(New DBUpdate("Adding ModuleKey column to MenuItems", PATCH_VERSION))
                updates.Add(New DBUpdate("Adding remaining menu items to the Find It widget", PATCH_VERSION))
                updates.Add(New DBUpdate("Adding additional fields to the ErrorLogs table", PATCH_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            AddColumn("dbo.MenuItems", "LookupDisplayText", Function(c) c.String(nullable:=False, maxLength:=50, unicode:=False))
            ' A fixed length with maxLength 2 makes this a two-character column, and shorter
            ' values are padded with spaces.
            AddColumn("dbo.MenuItems", "OfficeState", Function(c) c.String(nullable:=False, maxLength:=2, unicode:=False, fixedLength:=True))
            AddColumn("dbo.MenuItems", "ModuleKey", Function(c) c.String(nullable:=False, maxLength:=2, unicode:=False, fixedLength:=True))
            AddColumn("dbo.ErrorLogs", "Workstation", Function(c) c.String(maxLength:=50, unicode:=False))
            AddColumn("dbo.ErrorLogs", "EmailSent", Function(c) c.Boolean(nullable:=False))
            ' With no storeType, the column takes the provider's default DateTime mapping. Down
            ' sets it back to the date type, which drops any time of day stored in the meantime.
            AlterColumn("dbo.ErrorLogs", "DateStamp", Function(c) c.DateTime(nullable:=False))
        End Sub

        Public Overrides Sub Down()
            DropColumn("dbo.MenuItems", "ModuleKey")
            DropColumn("dbo.MenuItems", "OfficeState")
            DropColumn("dbo.MenuItems", "LookupDisplayText")
            ' Sub-definitions are deleted before their parent row. The = subquery expects at most
            ' one definition with this name.
            Sql("DELETE FROM dbo.ReportSubDefinitions WHERE ReportDefinitionID = (SELECT ReportDefinitionId FROM ReportDefinitions WHERE Name = '8_5x11_Title')")
            Sql("DELETE FROM dbo.ReportDefinitions WHERE Name = '8_5x11_Title'")
            AlterColumn("dbo.ErrorLogs", "DateStamp", Function(c) c.DateTime(nullable:=False, storeType:="date"))
            DropColumn("dbo.ErrorLogs", "EmailSent")
            DropColumn("dbo.ErrorLogs", "Workstation")
        End Sub

    End Class
End Namespace
