' Maps CollateralEntity to the Collateral table, with CollateralId as the key, length caps on the
' descriptive string properties and DocumentId stored in DocID.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class CollateralEntityMap
        Inherits EntityTypeConfiguration(Of CollateralEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.CollateralId)

            ' Properties
            Me.Property(Function(t) t.Year).
                HasMaxLength(4)

            Me.Property(Function(t) t.Make).
                HasMaxLength(20)

            ' VIN is limited to 25 characters, and a longer value fails validation on save.
            Me.Property(Function(t) t.VIN).
                HasMaxLength(25)

            ' Notes allows up to 512 characters, which is the largest cap in this map.
            Me.Property(Function(t) t.Notes).
                HasMaxLength(512)

            ' Table & Column Mappings
            Me.ToTable("Collateral")
            Me.Property(Function(t) t.CollateralId).HasColumnName("CollateralID")
            ' DocumentId is stored as DocID only as a column, because no navigation or foreign key
            ' to a document entity is declared here.
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            ' Year carries a HasMaxLength(4) above, and that facet applies only to string or
            ' binary properties, so Year is stored as text of at most four characters rather than
            ' as a number.
            Me.Property(Function(t) t.Year).HasColumnName("Year")
            Me.Property(Function(t) t.Make).HasColumnName("Make")
            Me.Property(Function(t) t.VIN).HasColumnName("VIN")
            Me.Property(Function(t) t.Notes).HasColumnName("Notes")

        End Sub

    End Class
End Namespace
