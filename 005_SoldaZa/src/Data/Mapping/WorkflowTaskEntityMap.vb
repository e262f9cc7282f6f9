' Maps the workflow task entity to WorkflowTasks and relies mostly on conventions: it sets only
' the key, the column names and one length.
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
    Public Class WorkflowTaskEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowTaskEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()
            HasKey(Function(t) t.TaskId)
            ' Settings on the same property add up, so TaskName gets both this 20-character limit
            ' and the column name set below.
            Me.Property(Function(t) t.TaskName).HasMaxLength(20)
            ToTable("WorkflowTasks")
            Me.Property(Function(t) t.TaskId).HasColumnName("TaskID")
            Me.Property(Function(t) t.TaskName).HasColumnName("TaskName")
            ' No column types are given in this map, so each one comes from its CLR property type.
            Me.Property(Function(t) t.ReportSort).HasColumnName("ReportSort")
            Me.Property(Function(t) t.Group).HasColumnName("Group")
            Me.Property(Function(t) t.Type).HasColumnName("Type")
            Me.Property(Function(t) t.TaskKey).HasColumnName("TaskKey")
        End Sub
    End Class
End Namespace
