' Registers a new security key for the eRecording Fees Report in Keys and grants it to every role
' that already holds admin_reports. Rollback deletes those grants first and then the key. Both
' steps are raw SQL, so the rows they touch depend on the data present when they run.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports DocuProCommon.POCO

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class _2018_4_2_1
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ReadOnly Resources As System.Resources.ResourceManager

        ''' <summary>
        ''' Same release tag as _2018_4_2_2, so both changes are reported under one release.
        ''' </summary>
        Const RELEASE_VERSION As String = "2018.4.2.0"

        Public Sub New()
            Me.Resources = New System.Resources.ResourceManager(GetType(_2018_4_2_1))

        End Sub

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                Return "201807121521147_2018_4_2_1"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Me.Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim lstUpdates As New List(Of DBUpdate)

                'NOTE: if description spans multiple lines, add a '&' before the '_' to make the text concatenation work
                lstUpdates.Add(New DBUpdate("Add new security key for eRecording Fees Report", RELEASE_VERSION))

                Return lstUpdates
            End Get

        End Property

        Public Overrides Sub Up()
            ' Inserts one row for each KeyGroups row named Reporting. With no such group nothing
            ' is inserted, and with two such groups the same KeyID is inserted twice.
            Sql("INSERT INTO [dbo].[Keys] ([KeyID], [KeyGroupID], [KeyName], [Description], [Warning]) SELECT 'rep_erecording_fees', KeyGroupID, 'Run eRecording Fees Report', '', 0 FROM KeyGroups WHERE GroupName = 'Reporting'")
            ' Runs after the key insert so the key exists before any role refers to it. Each role
            ' holding admin_reports gets one matching grant.
            Sql("INSERT INTO [dbo].[RoleKeys] (RoleID, KeyID) SELECT RoleID, 'rep_erecording_fees' AS KeyID FROM RoleKeys WHERE KeyID = 'admin_reports'")

        End Sub

        Public Overrides Sub Down()
            ' Grants are removed first, the reverse of Up, so no RoleKeys row is left pointing at
            ' a deleted key.
            Sql("DELETE FROM [dbo].[RoleKeys] WHERE KeyID = 'rep_erecording_fees'")
            Sql("DELETE FROM [dbo].[KEYS] WHERE KeyID = 'rep_erecording_fees'")

        End Sub
    End Class
End Namespace
