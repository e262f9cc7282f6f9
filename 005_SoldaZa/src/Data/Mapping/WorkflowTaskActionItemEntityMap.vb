' Maps the task-to-action-item link entity onto WorkflowTaskActionItems, with a surrogate identity
' key and two required int columns.
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WorkflowTaskActionItemEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowTaskActionItemEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
        Public Sub New()
            ToTable("WorkflowTaskActionItems")
            HasKey(Function(x) x.Id)

            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Both ids are required, so each row names a task and an action item. Because the key
            ' is ID alone, this mapping sets no uniqueness on the pair.
            Me.Property(Function(x) x.TaskId).HasColumnName("TaskID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.ActionItemId).HasColumnName("ActionItemID").IsRequired().HasColumnType("int")
        End Sub
    End Class
End Namespace
