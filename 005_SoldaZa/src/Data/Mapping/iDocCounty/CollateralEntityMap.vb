' Maps CollateralEntity onto the Collateral table with an identity key and optional, non-Unicode
' text columns. Its DocID column is the foreign key that DocumentEntityMap ties to a document's
' Collaterals collection.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
  Public Class CollateralEntityMap
    Inherits EntityTypeConfiguration(Of CollateralEntity)

    Public Sub New()

      ' Primary Key
      ToTable("Collateral")
      HasKey(Function(x) x.CollateralId)

      ' Properties
      Me.Property(Function(x) x.CollateralId).IsRequired() _
        .HasColumnName("CollateralID") _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)

      ' This is optional because the relationship from Documents is optional, so a collateral row
      ' may have no DocID.
      Me.Property(Function(x) x.DocumentId).IsOptional() _
        .HasColumnName("DocID") _
        .HasColumnType("int")

      Me.Property(Function(x) x.Year).IsOptional() _
        .HasColumnName("Year") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(4)

      Me.Property(Function(x) x.Make).IsOptional() _
        .HasColumnName("Make") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(20)

      ' Unlike in ProtectedVins, VIN is optional here and limited to 20 characters, so a
      ' 25-character VIN accepted there would not fit here.
      Me.Property(Function(x) x.Vin).IsOptional() _
        .HasColumnName("VIN") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(20)

      Me.Property(Function(x) x.Notes).IsOptional() _
        .HasColumnName("Notes") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(512)

    End Sub

  End Class
End Namespace
