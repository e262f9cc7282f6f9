' Maps the link between a workflow task and a workflow step onto WorkflowTaskSteps, using a
' surrogate identity key and two required int columns.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WorkflowTaskStepEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowTaskStepEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
        Public Sub New()
            ToTable("WorkflowTaskSteps")
            HasKey(Function(x) x.Id)

            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' Both ids are required, and because the key is ID alone, this mapping does not itself
            ' make a task-step pair unique.
            Me.Property(Function(x) x.WorkflowTaskId).HasColumnName("WorkflowTaskID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.WorkflowStepId).HasColumnName("WorkflowStepID").IsRequired().HasColumnType("int")
        End Sub
    End Class
End Namespace
