' Makes no schema change, because Up and Down are both empty. Applying it only records the
' migration and adds one "Database sync" entry to the update descriptions.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class DatabaseSyncNoOpMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2020.1.0.0"
        ''' <summary>
        ''' A new one-item list is built on every read, so one caller's changes never reach later
        ''' reads.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("Database sync", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Public Overrides Sub Up()

        End Sub
    
        Public Overrides Sub Down()

        End Sub
    
    End Class
End Namespace
