' Creates a widget catalog and a widget, then links them. Every name comes from
' EnumHelpers.GetEnumDescription, so the SQL and the three update descriptions use the same text.
' Down removes the link, then the widget, then the catalog, the reverse of Up.
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO
Imports DocuProCommon.Enums
Imports DocuProCommon.Core

Namespace Migrations
    Partial Public NotInheritable Class Release2018_1_1
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION As String = "2018.1.1.0"

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates As New List(Of DBUpdate)
                updates.Add(New DBUpdate("Creating " & EnumHelpers.GetEnumDescription(WidgetCatalogs.eRecording) & " Catalog", RELEASE_VERSION))
                updates.Add(New DBUpdate("Adding ""Pending eRecording Tasks"" widget", RELEASE_VERSION))
                updates.Add(New DBUpdate("Add Pending eRecording Tasks widget to eRecording catalog", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            Sql("INSERT INTO [dbo].[WidgetCatalog] ([Name]) VALUES ('" & EnumHelpers.GetEnumDescription(WidgetCatalogs.eRecording) & "')")
            ' Concatenating the enum member converts it to its underlying numeric value, which
            ' goes into InternalKey, while Name gets its description.
            Sql("INSERT INTO [dbo].[Widgets] ([Name], [InternalKey]) VALUES ('" & EnumHelpers.GetEnumDescription(WidgetControls.PendingeRecordingTasks) & "', " & WidgetControls.PendingeRecordingTasks & ")")
            ' Relies on the two inserts above having run first. The cross join, filtered by both
            ' names, adds one link for each matching widget and catalog pair, so exactly one link
            ' when each name is unique.
            Sql("INSERT INTO dbo.WidgetCatalogWidgets (WidgetID, CatalogID) SELECT w.ID, wc.ID FROM dbo.Widgets w CROSS JOIN dbo.WidgetCatalog wc WHERE w.Name = '" & EnumHelpers.GetEnumDescription(WidgetControls.PendingeRecordingTasks) & "' AND wc.Name = '" & EnumHelpers.GetEnumDescription(WidgetCatalogs.eRecording) & "'")
        End Sub

        Public Overrides Sub Down()
            ' The = subquery needs at most one widget with this name, otherwise the statement
            ' fails.
            Sql("DELETE FROM WidgetCatalogWidgets WHERE WidgetID = (SELECT ID FROM Widgets WHERE Name = '" & EnumHelpers.GetEnumDescription(WidgetControls.PendingeRecordingTasks) & "')")
            Sql("DELETE FROM Widgets WHERE Name = '" & EnumHelpers.GetEnumDescription(WidgetControls.PendingeRecordingTasks) & "'")
            Sql("DELETE FROM dbo.WidgetCatalog WHERE NAME = '" & EnumHelpers.GetEnumDescription(WidgetCatalogs.eRecording) & "'")
        End Sub
    End Class
End Namespace
