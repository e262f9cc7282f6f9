' Tells Entity Framework how fee input entities map to the FeeInputs table. FeeInputID is the key,
' six text fields get length limits, and every property is tied to a column of the same name. The
' rules take effect when this configuration is added to a model builder.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
    Public Class FeeInputEntityMap
        Inherits EntityTypeConfiguration(Of FeeInputEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.FeeInputID)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(50)
            Me.Property(Function(t) t.Code).HasMaxLength(20)
            ' Type allows only two characters, so any longer value fails Entity Framework
            ' validation when changes are saved.
            Me.Property(Function(t) t.Type).HasMaxLength(2)
            Me.Property(Function(t) t.InternalType).HasMaxLength(12)
            Me.Property(Function(t) t.LookupGroup).HasMaxLength(50)
            Me.Property(Function(t) t.PRIAName).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("FeeInputs")
            Me.Property(Function(t) t.FeeInputID).HasColumnName("FeeInputID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            Me.Property(Function(t) t.Code).HasColumnName("Code")
            Me.Property(Function(t) t.Type).HasColumnName("Type")
            Me.Property(Function(t) t.InternalType).HasColumnName("InternalType")
            ' SortOrder, MaxLength and CustomFieldID get column names but no length limit here.
            Me.Property(Function(t) t.SortOrder).HasColumnName("SortOrder")
            Me.Property(Function(t) t.MaxLength).HasColumnName("MaxLength")
            Me.Property(Function(t) t.CustomFieldID).HasColumnName("CustomFieldID")
            Me.Property(Function(t) t.LookupGroup).HasColumnName("LookupGroup")
            Me.Property(Function(t) t.PRIAName).HasColumnName("PRIAName")
        End Sub
    End Class

End Namespace
