Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Public Class ProductVersionEntityMap
    Inherits EntityTypeConfiguration(Of ProductVersionEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("ProductVersions")
        Me.HasKey(Function(x) x.Id)

        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.ProductId).HasColumnName("ProductID").IsRequired().HasColumnType("int")
        ' Version and PackagePath are nvarchar, unlike the varchar text columns in the other maps,
        ' so they store Unicode text.
        Me.Property(Function(x) x.Version).HasColumnName("Version").IsOptional().HasColumnType("nvarchar").HasMaxLength(10)
        ' VersionNumber and Version are separate optional columns, and this map does not tie one
        ' to the other.
        Me.Property(Function(x) x.VersionNumber).HasColumnName("VersionNumber").IsOptional().HasColumnType("int")
        ' Released is optional, but when it is set it must fall within the SQL datetime range.
        Me.Property(Function(x) x.Released).HasColumnName("Released").IsOptional().HasColumnType("datetime")
        Me.Property(Function(x) x.PackagePath).HasColumnName("PackagePath").IsOptional().HasColumnType("nvarchar").HasMaxLength(512)
        Me.Property(Function(x) x.MinimumBratenoVersionId).HasColumnName("MinimumBratenoVersionId").IsOptional().HasColumnType("int")

    End Sub
End Class
