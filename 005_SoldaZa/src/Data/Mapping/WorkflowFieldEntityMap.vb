Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class WorkflowFieldEntityMap
    Inherits EntityTypeConfiguration(Of WorkflowFieldEntity)

    ''' <summary>
    ''' This uses the System.Diagnostics.CodeAnalysis attribute, which carries no reason flags.
    ''' </summary>
    <ExcludeFromCodeCoverage()> _
    Public Sub New()

        ' Primary Key
        Me.HasKey(Function(t) t.FieldId)

        ' Properties
        ' FieldNames may have up to 50 characters
        Me.Property(Function(t) t.FieldName).HasMaxLength(50)

        ' FieldKeys may have up to 25 characters
        Me.Property(Function(t) t.FieldKey).HasMaxLength(25)

        ' ControlNames may have up to 50 characters
        Me.Property(Function(t) t.ControlName).HasMaxLength(50)

        ' ParentControl names may have up to 50 characters
        Me.Property(Function(t) t.ParentControl).HasMaxLength(50)
        ' Table & Column Mappings
        Me.ToTable("WorkflowFields")
        ' No column types, nullability or generation option are set, so EF conventions decide
        ' them. These names match the property names.
        Me.Property(Function(t) t.FieldId).HasColumnName("FieldId")
        Me.Property(Function(t) t.FieldName).HasColumnName("FieldName")
        Me.Property(Function(t) t.FieldKey).HasColumnName("FieldKey")
        Me.Property(Function(t) t.ControlName).HasColumnName("ControlName")
        Me.Property(Function(t) t.ParentControl).HasColumnName("ParentControl")
        ' These three columns get no facets beyond their names, so their types and nullability
        ' come from the entity properties.
        Me.Property(Function(t) t.MinAutoIndexConfidence).HasColumnName("MinAutoIndexConfidence")
        Me.Property(Function(t) t.IsContainer).HasColumnName("IsContainer")
        Me.Property(Function(t) t.AllowUserMaintenance).HasColumnName("AllowUserMaintenance")
    End Sub
End Class
End Namespace
