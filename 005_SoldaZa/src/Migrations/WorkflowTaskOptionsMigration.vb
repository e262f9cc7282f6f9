Imports System.CodeDom.Compiler
Imports System.Data.Entity.Migrations
Imports System.Resources
Imports DocuProCommon.POCO

Namespace Migrations

    ''' <summary>
    ''' Entity Framework migration that also implements IDBUpdate, so besides its schema steps it
    ''' reports a human-readable description of the change.
    ''' </summary>
    <GeneratedCodeAttribute("EntityFramework.Migrations", "6.2.0-61023")>
    Public NotInheritable Class WorkflowTaskOptionsMigration
        Inherits DbMigration
        Implements System.Data.Entity.Migrations.Infrastructure.IMigrationMetadata
        Implements IDBUpdate


        ''' <summary>
        ''' Resources are looked up under this class's type name, and only the Target entry is read
        ''' from them here.
        ''' </summary>
        Private ReadOnly Resources As ResourceManager = New ResourceManager(GetType(WorkflowTaskOptionsMigration))

        ''' <summary>
        ''' The release string that is attached to the one DBUpdate entry below.
        ''' </summary>
        Private Const RELEASE_VERSION As String = "2019.3.0.0"

        ''' <summary>
        ''' A new one-item list is built on each read, so changes a caller makes to it are not kept.
        ''' </summary>
        ReadOnly Property UpdateDescriptions As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Return New List(Of DBUpdate) From
                    {
                        New DBUpdate("Adding tables to facilitate eRecording Workflow Task Options.", RELEASE_VERSION)
                    }
            End Get
        End Property

        ''' <summary>
        ''' Entity Framework records this Id in its migrations history to tell whether the migration
        ''' has already been applied.
        ''' </summary>
        Private ReadOnly Property IMigrationMetadata_Id() As String Implements Infrastructure.IMigrationMetadata.Id
            Get
                Return "201905282208190_2019_3_5_2"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source() As String Implements Infrastructure.IMigrationMetadata.Source
            Get
                ' Returning Nothing means no source model snapshot is supplied for this migration.
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target() As String Implements Infrastructure.IMigrationMetadata.Target
            Get
                ' The target model snapshot comes from the class's resources rather than from
                ' code.
                Return Resources.GetString("Target")
            End Get
        End Property

        ''' <summary>
        ''' Each option value row ties one workflow task to one option and holds its value as a
        ''' non-Unicode string of at most 50 characters.
        ''' </summary>
        Public Overrides Sub Up()
            ' OptionId is an identity column, so the database assigns it.
            CreateTable(
                "dbo.WorkflowTaskOptions",
                Function(c) New With
                    {
                        .OptionId = c.Int(nullable:=False, identity:=True),
                        .OptionName = c.String(nullable:=False, maxLength:=50, unicode:=False)
                    }) _
                .PrimaryKey(Function(t) t.OptionId)
            ' This table is created second because its foreign key points at WorkflowTaskOptions.
            ' dbo.WorkflowTasks must already exist for the other foreign key.
            CreateTable(
                "dbo.WorkflowTaskOptionValues",
                Function(c) New With
                    {
                        .ID = c.Int(nullable:=False, identity:=True),
                        .WorkflowTaskID = c.Int(nullable:=False),
                        .WorkflowTaskOptionId = c.Int(nullable:=False),
                        .OptionValue = c.String(nullable:=False, maxLength:=50, unicode:=False)
                    }) _
                .PrimaryKey(Function(t) t.ID) _
                .ForeignKey("dbo.WorkflowTaskOptions", Function(t) t.WorkflowTaskOptionId) _
                .ForeignKey("dbo.WorkflowTasks", Function(t) t.WorkflowTaskID)
        End Sub

        ''' <summary>
        ''' The values table is dropped first. Its foreign keys reference WorkflowTaskOptions, which
        ''' cannot be dropped while they exist.
        ''' </summary>
        Public Overrides Sub Down()
            DropTable("dbo.WorkflowTaskOptionValues")
            ' Once both tables are dropped, the schema is back to its pre-migration state, and
            ' dbo.WorkflowTasks itself is left in place.
            DropTable("dbo.WorkflowTaskOptions")
        End Sub
    End Class
End Namespace
