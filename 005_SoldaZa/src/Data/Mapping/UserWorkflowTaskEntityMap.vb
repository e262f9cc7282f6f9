' Maps the user-to-task link entity onto the UserWorkflowTasks table through Entity Framework's
' fluent configuration, setting the key, column names and SQL types.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class UserWorkflowTaskEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of UserWorkflowTaskEntity)
        Public Sub New()
            ToTable("UserWorkflowTasks")
            HasKey(Function(x) x.UserWorkflowTaskId)
            ' The key is an identity column, so inserts leave it unset and the number the database
            ' generates is read back after saving.
            Me.Property(Function(x) x.UserWorkflowTaskId).HasColumnName("UserWorkflowTaskID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.TaskId).HasColumnName("TaskID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.DefaultView).HasColumnName("DefaultView").IsOptional().HasColumnType("bit")

        End Sub
    End Class
End Namespace
