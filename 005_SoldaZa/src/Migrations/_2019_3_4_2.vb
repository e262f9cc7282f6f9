' Registers a security key for removing documents from workflow and grants it to roles. Down
' deletes the grants before the key, so no grant is left pointing at a removed key.
Imports System.Data.Entity.Migrations
Imports DocuProCommon
Imports DocuProCommon.POCO

Namespace Migrations
    Public NotInheritable Class _2019_3_4_2
        Inherits DbMigration
        Implements IDBUpdate

        Private Const RELEASE_VERSION = "2019.3.0.0"

        Public Overrides Sub Up()
            ' Adds one key row for each KeyGroups row named Workflow; if no such group exists, no
            ' key is inserted.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'wf_removedocuments', KeyGroupID, 'Remove Documents From Workflow', '', 0 FROM KeyGroups WHERE GroupName = 'Workflow'")
            ' Every role that already holds wf_access receives the new key, so current workflow
            ' roles have it without manual setup; roles without wf_access get nothing.
            Sql("INSERT INTO [dbo].[RoleKeys] (RoleID, KeyID) SELECT RoleID, 'wf_removedocuments' AS KeyID FROM RoleKeys WHERE KeyID = 'wf_access'")
        End Sub

        Public Overrides Sub Down()
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'wf_removedocuments'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'wf_removedocuments'")
        End Sub

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From {
                    New DBUpdate("Added Security Key for removing documents from workflow.", RELEASE_VERSION)
                }
            End Get
        End Property
    End Class
End Namespace
