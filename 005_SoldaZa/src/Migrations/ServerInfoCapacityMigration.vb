' Widens eight string columns of the dbo.ServerInfo table as an Entity Framework code-first
' migration and reports the change through IDBUpdate. Up raises each maximum length. Down sets the
' earlier, smaller limits again, going through the columns in reverse order. UpdateDescriptions
' supplies one DBUpdate entry tagged with PATCH_VERSION, whether or not Up or Down has run.
Imports System.Data.Entity
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Public Partial NotInheritable Class ServerInfoCapacityMigration
        Inherits DbMigration
        Implements IDBUpdate


        ''' <summary>
        ''' Version label passed as the second argument of the DBUpdate entry; Up and Down never
        ''' read it.
        ''' </summary>
        Private Const PATCH_VERSION = "2017.4 P6"
        Public ReadOnly Property UpdateDescriptions As System.Collections.Generic.List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' A new list is built on every read of the property, so a caller that changes it
                ' does not affect later reads.
                Dim lst As New List(Of DBUpdate)
                lst.Add(New DBUpdate("Increasing capacity of columns in ServerInfo", PATCH_VERSION))
                Return lst
            End Get
        End Property
        Public Overrides Sub Up()
            ' Every column keeps nullable:=False, so only the length changes; for example,
            ' SQLServerName grows from the 50 set in Down to 250 here.
            AlterColumn("dbo.ServerInfo", "SQLServerName", Function(c) c.[String](nullable:=False, maxLength:=250))
            AlterColumn("dbo.ServerInfo", "SQLServerVersion", Function(c) c.[String](nullable:=False, maxLength:=500))
            AlterColumn("dbo.ServerInfo", "OS", Function(c) c.[String](nullable:=False, maxLength:=250))
            AlterColumn("dbo.ServerInfo", "Memory", Function(c) c.[String](nullable:=False, maxLength:=250))
            AlterColumn("dbo.ServerInfo", "CPU", Function(c) c.[String](nullable:=False, maxLength:=1000))
            AlterColumn("dbo.ServerInfo", "FreeDiskSpace", Function(c) c.[String](nullable:=False, maxLength:=250))
            AlterColumn("dbo.ServerInfo", "ServerName", Function(c) c.[String](nullable:=False, maxLength:=100))
            AlterColumn("dbo.ServerInfo", "ServerIP", Function(c) c.[String](nullable:=False, maxLength:=250))
        End Sub

        Public Overrides Sub Down()
            ' Shrinking a column, such as ServerIP from 250 back to 15, needs every stored value
            ' to fit the smaller limit.
            AlterColumn("dbo.ServerInfo", "ServerIP", Function(c) c.[String](nullable:=False, maxLength:=15))
            AlterColumn("dbo.ServerInfo", "ServerName", Function(c) c.[String](nullable:=False, maxLength:=50))
            AlterColumn("dbo.ServerInfo", "FreeDiskSpace", Function(c) c.[String](nullable:=False, maxLength:=25))
            AlterColumn("dbo.ServerInfo", "CPU", Function(c) c.[String](nullable:=False, maxLength:=250))
            AlterColumn("dbo.ServerInfo", "Memory", Function(c) c.[String](nullable:=False, maxLength:=25))
            AlterColumn("dbo.ServerInfo", "OS", Function(c) c.[String](nullable:=False, maxLength:=100))
            AlterColumn("dbo.ServerInfo", "SQLServerVersion", Function(c) c.[String](nullable:=False, maxLength:=350))
            AlterColumn("dbo.ServerInfo", "SQLServerName", Function(c) c.[String](nullable:=False, maxLength:=50))
        End Sub
    End Class
End Namespace
