' Entity Framework code-first configuration that maps CustomFieldGroupEntity to the
' CustomFieldGroups table. FieldGroupID is the key and is filled in by a database identity, while
' GroupName and TabName get length caps and explicit column names.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class CustomFieldGroupEntityMap
    Inherits EntityTypeConfiguration(Of CustomFieldGroupEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        HasKey(Function(t) t.FieldGroupID)

        ' Field Properties
        Me.Property(Function(t) t.GroupName).HasMaxLength(20)
        Me.Property(Function(t) t.TabName).HasMaxLength(8)
        ' With Identity, inserts leave FieldGroupID to the database, and EF reads the new value
        ' back after saving.
        Me.Property(Function(t) t.FieldGroupID).HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.Identity)

        ' Table & Column Mappings
        ToTable("CustomFieldGroups")
        Me.Property(Function(t) t.FieldGroupID).HasColumnName("FieldGroupID")
        Me.Property(Function(t) t.GroupName).HasColumnName("GroupName")
        Me.Property(Function(t) t.TabName).HasColumnName("TabName")

    End Sub
End Class
End Namespace
