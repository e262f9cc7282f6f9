' Entity Framework configuration that maps HistoricalIndexListingEntity to the
' HistoricalIndexListings table, keyed by HistoricalIndexListingId. It sets a required name and
' maps columns for a restriction flag, a parent ID, a removal flag and a last-modified time.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class HistoricalIndexListingEntityMap
    Inherits EntityTypeConfiguration(Of HistoricalIndexListingEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        Me.HasKey(Function(t) t.HistoricalIndexListingId)
        ' IsRequired makes Name a non-null column of at most 100 characters.
        Me.Property(Function(t) t.Name).IsRequired.HasMaxLength(100)


        ' Table & Column Mappings
        Me.ToTable("HistoricalIndexListings")
        Me.Property(Function(t) t.HistoricalIndexListingId).HasColumnName("HistoricalIndexListingId")
        Me.Property(Function(t) t.Name).HasColumnName("Name")
        Me.Property(Function(t) t.Restricted).HasColumnName("Restricted")
        Me.Property(Function(t) t.ParentId).HasColumnName("ParentID")
        Me.Property(Function(t) t.Removed).HasColumnName("Removed")
        Me.Property(Function(t) t.LastModifiedDateTime).HasColumnName("LastModifiedDateTime")
    End Sub
End Class
End Namespace
