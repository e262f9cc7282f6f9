' Maps MarriageFieldEntity to the MarriageFields table, keyed by MarriageFieldID, which the
' database generates as an identity on insert.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class MarriageFieldEntityMap
        Inherits EntityTypeConfiguration(Of MarriageFieldEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()

            ' Table
            Me.ToTable("MarriageFields")

            ' Primary Key
            Me.HasKey(Function(x) x.MarriageFieldId)

            ' Columns
            Me.Property(Function(x) x.MarriageFieldId).HasColumnName("MarriageFieldID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Description is the only non-key column and it is required. A null value, or one
            ' longer than 50 characters, fails EF validation when saving.
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)

        End Sub

    End Class

End Namespace
