Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations
    ''' <summary>
    ''' The class is an EF migration (DbMigration) that also implements IMigrationMetadata, which
    ''' gives EF its Id and model snapshots, and IDBUpdate, which supplies readable descriptions of
    ''' the patch.
    ''' </summary>
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.1.3-40302")>
    Public NotInheritable Class WorkflowHelperColumnsPatch
        Inherits DbMigration
        Implements IMigrationMetadata
        Implements IDBUpdate

        ''' <summary>
        ''' The manager is keyed to this class's type, so it reads the resource set embedded for
        ''' this migration, where the Target model snapshot is stored.
        ''' </summary>
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(WorkflowHelperColumnsPatch))

        Private Const PATCH_VERSION As String = "2017.3 P3"

        Private ReadOnly Property IMigrationMetadata_Id() As String Implements IMigrationMetadata.Id
            Get
                ' One above HispanicOriginPatch's Id, so EF applies this migration after that one.
                Return "201707012101430_2017_3_P3"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements IMigrationMetadata.Source
            Get
                ' No source model is supplied with this migration.
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements IMigrationMetadata.Target
            Get
                ' GetString returns Nothing when the resource set has no Target entry.
                Return Resources.GetString("Target")
            End Get
        End Property

        Public ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                ' A fresh list is built on every read, so a caller that changes it does not affect
                ' later reads.
                Dim updates = New List(Of DBUpdate)
                ' A single description, labelled with PATCH_VERSION.
                updates.Add(New DBUpdate("Adding new columns to WorkflowSchemas for additional helper image functionality", PATCH_VERSION))
                Return updates
            End Get
        End Property

        Public Overrides Sub Up()
            ' Both columns default to False, so existing workflow schemas start with both helper
            ' options off.
            AddColumn("dbo.WorkflowSchemas", "HelperSameBookPageAsParent", Function(c) c.Boolean(nullable:=False, defaultValue:=False))
            ' Non-nullable columns need the default so that rows already in the table get a value
            ' when the column is added.
            AddColumn("dbo.WorkflowSchemas", "HelperIndexFileNumberOnParent", Function(c) c.Boolean(nullable:=False, defaultValue:=False))
        End Sub

        ''' <summary>
        ''' Drops happen in the reverse of Up's order.
        ''' </summary>
        Public Overrides Sub Down()
            ' The last column added in Up is the first one dropped here.
            DropColumn("dbo.WorkflowSchemas", "HelperIndexFileNumberOnParent")
            DropColumn("dbo.WorkflowSchemas", "HelperSameBookPageAsParent")
        End Sub
    End Class
End Namespace
