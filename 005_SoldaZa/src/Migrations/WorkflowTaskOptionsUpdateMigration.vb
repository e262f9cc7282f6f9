' Entity Framework 6 migration whose Up and Down contain no schema operations. Applying or
' reverting it only moves EF's migration history to this Id, with the Target model snapshot taken
' from its resources. Its IDBUpdate entry still reports a WorkflowTaskOptions update under release
' 2019.3.0.0.
Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class WorkflowTaskOptionsUpdateMigration
        Inherits DbMigration
        Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
        Implements IDBUpdate


        ''' <summary>
        ''' Supplies the "Target" resource entry, the only one this class reads.
        ''' </summary>
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(WorkflowTaskOptionsUpdateMigration))

        Private Const RELEASE_VERSION As String = "2019.3.0.0"

        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From
                    {
                        New DBUpdate("Updating WorkflowTaskOptions table.", RELEASE_VERSION)
                    }
            End Get
        End Property

        ''' <summary>
        ''' The timestamp prefix places this migration after RecordSyncQueueResponseMigration in
        ''' EF's ordering.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements Infrastructure.IMigrationMetadata.Id
            Get
                Return "201905301530230_2019_3_5_3"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements Infrastructure.IMigrationMetadata.Source
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements Infrastructure.IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property

        ''' <summary>
        ''' No operations, so upgrading leaves the database schema unchanged.
        ''' </summary>
        Public Overrides Sub Up()
        End Sub

        ''' <summary>
        ''' Also empty, so reverting past this migration changes nothing either.
        ''' </summary>
        Public Overrides Sub Down()
        End Sub

    End Class

End Namespace
