' Maps zip code lookup rows to the ZipCodes table. The key is a database-generated int identity.
' Every other column is an optional non-Unicode varchar with a fixed maximum length.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums


Namespace Data.Mapping
  Public Class ZipCodeEntityMap
    Inherits EntityTypeConfiguration(Of ZipCodeEntity)

    Sub New()
      ' Table & Column Mappings
      Me.ToTable("ZipCodes")

      ' Primary Key
      Me.HasKey(Function(x) x.ZipCodeId)

      ' Properties
      Me.Property(Function(x) x.ZipCodeId).HasColumnName("ZipCodeID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
      ' Five characters holds a plain code such as "12345". A ZIP+4 value like "12345-6789" (10
      ' characters) fails validation here.
      Me.Property(Function(x) x.Zip).HasColumnName("Zip").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(5)
      Me.Property(Function(x) x.City).HasColumnName("City").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
      Me.Property(Function(x) x.State).HasColumnName("State").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
      Me.Property(Function(x) x.County).HasColumnName("County").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
      ' Latitude and longitude are kept as text, so any numeric use has to parse them first.
      Me.Property(Function(x) x.Lat).HasColumnName("Lat").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
      Me.Property(Function(x) x.Lon).HasColumnName("Lon").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
      Me.Property(Function(x) x.Type).HasColumnName("Type").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(12)
    End Sub

  End Class
End Namespace
