' Maps ProductVersionEntity to the ProductVersions table. Apart from the identity ID and the
' required ProductID, every column is optional, so a row can exist with only its product link.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.ApexProducts

Namespace Data.Mapping.ApexProducts
Public Class ProductVersionEntityMap
  Inherits EntityTypeConfiguration(Of ProductVersionEntity)
  <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
  Public Sub New()
    Me.ToTable("ProductVersions")

    Me.HasKey(Function(x) x.Id)

    Me.Property(Function(x) x.Id) _
        .HasColumnName("ID") _
        .IsRequired() _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

    Me.Property(Function(x) x.ProductId) _
        .HasColumnName("ProductID") _
        .IsRequired() _
        .HasColumnType("int")

    ' Unlike the other tables mapped here, Version and PackagePath are nvarchar and so hold
    ' Unicode text. Version allows up to 10 characters and PackagePath up to 512.
    Me.Property(Function(x) x.Version) _
        .HasColumnName("Version") _
        .IsOptional() _
        .HasColumnType("nvarchar") _
        .HasMaxLength(10)

    Me.Property(Function(x) x.VersionNumber) _
        .HasColumnName("VersionNumber") _
        .IsOptional() _
        .HasColumnType("int")

    Me.Property(Function(x) x.Released) _
        .HasColumnName("Released") _
        .IsOptional() _
        .HasColumnType("datetime")

    Me.Property(Function(x) x.PackagePath) _
        .HasColumnName("PackagePath") _
        .IsOptional() _
        .HasColumnType("nvarchar") _
        .HasMaxLength(512)

    ' Only the id value is stored here, because this map configures no relationship to another
    ' table.
    Me.Property(Function(x) x.MinimumDocuproVersionId) _
        .HasColumnName("MinimumDocuproVersionId") _
        .IsOptional() _
        .HasColumnType("int")
  End Sub
End Class
End Namespace
