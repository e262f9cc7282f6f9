' Adds one security key, "audit_access_results", to the Keys table under the Utilities key group
' so that roles can be granted access to audit results. Down removes any role grants for that key
' and then the key itself.
Imports System
Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class AddAuditAccessKeyMigration
        Inherits DbMigration
        Implements IDBUpdate
        Const RELEASE_VERSION As String = "2020.1.0.0"
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim descriptions As List(Of DBUpdate) = New List(Of DBUpdate)
                descriptions.Add(New DBUpdate("Add new security key for viewing audit logs", RELEASE_VERSION))
                Return descriptions
            End Get
        End Property

        Public Overrides Sub Up()
            ' The INSERT … SELECT takes KeyGroupID from KeyGroups. It inserts one row for each
            ' group named Utilities, and none if no such group exists.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'audit_access_results', KeyGroupID, 'Access Audit Results', '', 0 FROM KeyGroups WHERE GroupName = 'Utilities'")
        End Sub

        Public Overrides Sub Down()
            ' RoleKeys rows that name the key are cleared before the key row, so no grant is left
            ' pointing at a removed key.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'audit_access_results'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'audit_access_results'")
        End Sub

    End Class
End Namespace
