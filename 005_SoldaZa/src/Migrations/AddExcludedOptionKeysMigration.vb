' Creates the ExcludedOptionKeys table, which lists option keys to leave out of options auditing,
' and seeds a global Options row whose key is audit_trigger_options and whose value is Yes. Down
' removes both. The options audit trigger's generated SQL reads this table by name, so the table
' must exist whenever that trigger fires.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class AddExcludedOptionKeysMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2020.1.0.0"
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("Added exclusions table and optionKey for options auditing", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Public Overrides Sub Up()
            CreateTable(
                "dbo.ExcludedOptionKeys",
                Function(c) New With
                    {
                        .ExcludedOptionId = c.Int(nullable:=False, identity:=True),
                        .ExcludedOptionKey = c.String(nullable:=False, maxLength:=50, unicode:=False)
                    }) _
                .PrimaryKey(Function(t) t.ExcludedOptionId)
            ' The unique index keeps each excluded key listed once, so inserting a duplicate key
            ' fails.
            CreateIndex("ExcludedOptionKeys", "ExcludedOptionKey", unique:=True, name:="IX_ExcludedOptionKeys")
            Sql("INSERT INTO Options (DeptID, UserID, OptionKey, OptionValue)VALUES (0,0,'audit_trigger_options','Yes') ")
        End Sub

        Public Overrides Sub Down()
            DropTable("dbo.ExcludedOptionKeys")
            ' This deletes every Options row with that key, whatever its DeptID and UserID.
            Sql("DELETE FROM Options WHERE OptionKey = 'audit_trigger_options'")
        End Sub

    End Class
End Namespace
