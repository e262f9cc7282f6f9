' Maps MarriageCeremonyTypeEntity to the MarriageCeremonyType table, keyed by an identity ID that
' the database generates on insert.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class MarriageCeremonyTypeEntityMap
        Inherits EntityTypeConfiguration(Of MarriageCeremonyTypeEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()
            ' Table
            Me.ToTable("MarriageCeremonyType")

            ' Primary Key
            Me.HasKey(Function(x) x.Id)

            ' Columns
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Name is required here, so a null Name fails EF validation before the insert. It is
            ' also capped at 50 characters.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Active and Sort are nullable, and this map sets no default for them. Rows saved
            ' without values store null.
            Me.Property(Function(x) x.Active).HasColumnName("Active").IsOptional.HasColumnType("bit")
            Me.Property(Function(x) x.Sort).HasColumnName("Sort").IsOptional.HasColumnType("int")

        End Sub
    End Class

End Namespace
