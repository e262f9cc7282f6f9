' Maps marriage field type entities to the MarriageFieldTypes table. MarriageFieldTypeID is the
' key, and Description is required and limited to 50 characters.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
    Public Class MarriageFieldTypeEntityMap
        Inherits EntityTypeConfiguration(Of MarriageFieldTypeEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.MarriageFieldTypeID)

            ' Properties
            Me.Property(Function(t) t.Description).IsRequired().HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("MarriageFieldTypes")
            Me.Property(Function(t) t.MarriageFieldTypeID).HasColumnName("MarriageFieldTypeID")
            Me.Property(Function(t) t.Description).HasColumnName("Description")
        End Sub
    End Class

End Namespace
