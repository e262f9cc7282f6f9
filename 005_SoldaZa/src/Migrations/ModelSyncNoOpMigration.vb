' Up and Down are both empty, so this migration changes no schema. It exists to record a step and
' supply one "DB/Model Sync" description.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class ModelSyncNoOpMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2019.4.0.0"
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("DB/Model Sync", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        ''' <summary>
        ''' Left empty, so applying or rolling back this step touches no tables.
        ''' </summary>
        Public Overrides Sub Up()

        End Sub

        Public Overrides Sub Down()

        End Sub

    End Class
End Namespace
