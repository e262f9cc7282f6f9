' Maps the task option entity to WorkflowTaskOptions, with a key the database generates and a
' required non-Unicode name.
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
    Public Class WorkflowTaskOptionEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowTaskOptionEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()
            HasKey(Function(t) t.OptionId)
            ' The length and Unicode settings here combine with the column name and IsRequired set
            ' on the same property below.
            Me.Property(Function(t) t.OptionName).HasMaxLength(50).IsUnicode(False)
            ToTable("WorkflowTaskOptions")
            Me.Property(Function(t) t.OptionId).HasColumnName("OptionId").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(t) t.OptionName).HasColumnName("OptionName").IsRequired()
        End Sub
    End Class
End Namespace
