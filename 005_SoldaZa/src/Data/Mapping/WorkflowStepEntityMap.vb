' Configures the workflow step entity for the WorkflowSteps table, with an identity int key, a
' required name, optional text and flag columns, and a required IsUserDefined bit.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WorkflowStepEntityMap
        Inherits EntityTypeConfiguration(Of WorkflowStepEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
        Public Sub New()
            ToTable("WorkflowSteps")
            HasKey(Function(x) x.Id)

            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' Name is required, non-Unicode and at most 250 characters, while Instance and
            ' Description below allow NULL and up to 1000.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(250)
            Me.Property(Function(x) x.Instance).HasColumnName("Instance").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(1000)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(1000)
            Me.Property(Function(x) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
            Me.Property(Function(x) x.Sort).HasColumnName("Sort").IsOptional().HasColumnType("int")
            ' IsUserDefined is the only bit here marked as required, so every row needs true or
            ' false, while Active may be NULL.
            Me.Property(Function(x) x.IsUserDefined).HasColumnName("IsUserDefined").IsRequired().HasColumnType("bit")
        End Sub
    End Class
End Namespace
