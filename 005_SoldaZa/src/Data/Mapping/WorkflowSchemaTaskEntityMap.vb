' Maps the schema-task link entity onto WorkflowSchemaTasks, tying a schema to a task with an
' ordering number and a due time in hours.
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WorkflowSchemaTaskEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowSchemaTaskEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
        Public Sub New()
            ToTable("WorkflowSchemaTasks")
            HasKey(Function(x) x.WorkflowSchemaTaskId)

            ' The database generates this identity key, so inserts leave it unset.
            Me.Property(Function(x) x.WorkflowSchemaTaskId).HasColumnName("WorkflowSchemaTaskID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.SchemaId).HasColumnName("SchemaID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.TaskId).HasColumnName("TaskID").IsOptional().HasColumnType("int")
            ' TaskOrder and DueInHours are nullable ints, and NULL differs from 0: a NULL
            ' DueInHours holds no hours value, while 0 means zero hours.
            Me.Property(Function(x) x.TaskOrder).HasColumnName("TaskOrder").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.DueInHours).HasColumnName("DueInHours").IsOptional().HasColumnType("int")
        End Sub
    End Class
End Namespace
