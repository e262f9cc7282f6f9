' Maps MarriageProofTypeEntity to the MarriageProofTypes lookup table. The table has a
' database-generated ProofTypeID key, a proof name of up to 50 non-Unicode characters and an
' Active flag.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

  Public Class MarriageProofTypeEntityMap
      Inherits EntityTypeConfiguration(Of MarriageProofTypeEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleGetterSetter)>
    Public Sub New()

      Me.ToTable("MarriageProofTypes")
      Me.HasKey(Function(x) x.ProofTypeId)

      Me.Property(Function(x) x.ProofTypeId).HasColumnName("ProofTypeID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.Proof).HasColumnName("Proof").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        ' Active accepts null, so a row can be marked neither active nor inactive, and queries
        ' must decide how to treat it.
        Me.Property(Function(x) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")

    End Sub

  End Class

End Namespace
