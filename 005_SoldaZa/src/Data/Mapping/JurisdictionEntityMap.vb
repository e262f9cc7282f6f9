' Maps JurisdictionEntity to the Jurisdictions table, with JurisdictionID generated by the
' database as an identity key. The name and the code are both optional non-Unicode strings.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class JurisdictionEntityMap
        Inherits EntityTypeConfiguration(Of JurisdictionEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()

            ' Table
            Me.ToTable("Jurisdictions")

            ' Primary Key
            Me.HasKey(Function(x) x.JurisdictionId)

            ' Columns
            Me.Property(Function(x) x.JurisdictionId).HasColumnName("JurisdictionID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Allows up to 50 characters; a longer name fails EF validation at SaveChanges.
            Me.Property(Function(x) x.JurisdictionName).HasColumnName("JurisdictionName").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' The code holds at most 10 characters, and this map puts no uniqueness rule on it.
            Me.Property(Function(x) x.JurisdictionCode).HasColumnName("JurisdictionCode").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)

        End Sub

    End Class

End Namespace
