' Defines an Entity Framework migration that retires the "Close viewing tab" workflow step, which
' it finds by its Instance string. Up first deletes the task steps that use the step and then
' marks it inactive. Down only sets the step active again, so the deleted task-step rows are not
' restored. UpdateDescriptions reports the change under one release string.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class _2017_4_3
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        Private ReadOnly Resources As ResourceManager

        Private Const RELEASE_VERSION As String = "2017.4.1.3"

        Public Sub New()
            Resources = New ResourceManager(GetType(_2017_4_3))
        End Sub

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework orders and records migrations by this Id, so it must stay fixed
                ' once applied.
                Return "201708071953593_2017_4_3"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim updates = New List(Of DBUpdate)
                updates.Add(New DBUpdate("Inactivating workflow step ""Close viewing tab""", RELEASE_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' Task steps are cleared before the step is deactivated. The scalar subquery expects
            ' at most one step with this Instance, and if none matches, nothing is deleted.
            Sql("DELETE FROM WorkflowTaskSteps WHERE WorkflowStepID = (SELECT ID FROM WorkflowSteps WHERE Instance = 'ERecordingModule.Workflow.CloseTab')")
            Sql("UPDATE WorkflowSteps SET Active = 0 WHERE Instance = 'ERecordingModule.Workflow.CloseTab'")
        End Sub

        Public Overrides Sub Down()
            Sql("UPDATE WorkflowSteps SET Active = 1 WHERE Instance = 'ERecordingModule.Workflow.CloseTab'")
        End Sub

    End Class
End Namespace
