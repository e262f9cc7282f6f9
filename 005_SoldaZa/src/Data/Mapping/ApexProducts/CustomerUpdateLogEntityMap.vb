' Maps CustomerUpdateLogEntity to the CustomerUpdateLog table. RecordId is a database-generated
' key, and the remaining columns hold one update attempt's versions, result and details. The
' settings are fixed in the constructor and applied when EF builds the model.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities

Namespace Data.Mapping.ApexProducts
Public Class CustomerUpdateLogEntityMap
  Inherits EntityTypeConfiguration(Of CustomerUpdateLogEntity)
  <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMapping)>
  Public Sub New()
    Me.ToTable("CustomerUpdateLog")

    Me.HasKey(Function(x) x.RecordId)

    Me.Property(Function(x) x.RecordId) _
        .HasColumnName("RecordId") _
        .IsRequired() _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

    ' Setting None states that EF sends whatever CustomerId the code holds, so the caller must
    ' supply it before the insert.
    Me.Property(Function(x) x.CustomerId) _
        .HasColumnName("CustomerID") _
        .IsRequired() _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)

    ' FromVersion and ToVersion are limited to 15 non-Unicode characters, which is enough for a
    ' four-part version such as 10.0.12345.6789.
    Me.Property(Function(x) x.FromVersion) _
        .HasColumnName("FromVersion") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(15)

    Me.Property(Function(x) x.ToVersion) _
        .HasColumnName("ToVersion") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(15)

    Me.Property(Function(x) x.UpdateResult) _
        .HasColumnName("UpdateResult") _
        .IsRequired() _
        .HasColumnType("bit")

    Me.Property(Function(x) x.Details) _
        .HasColumnName("Details") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(5000)

    Me.Property(Function(x) x.Timestamp) _
        .HasColumnName("Timestamp") _
        .IsRequired() _
        .HasColumnType("datetime")

    ' No max length is given, so EF does no length check on ErrorMessage. With no IsRequired, it
    ' may also be null.
    Me.Property(Function(x) x.ErrorMessage) _
        .HasColumnName("ErrorMessage") _
        .IsUnicode(False) _
        .HasColumnType("varchar")

    ' IsOptional makes UpdatedBy a nullable column, so rows can be logged without a user.
    Me.Property(Function(x) x.UpdatedBy) _
        .HasColumnName("UpdatedBy") _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(50) _
        .IsOptional()
  End Sub
End Class
End Namespace
