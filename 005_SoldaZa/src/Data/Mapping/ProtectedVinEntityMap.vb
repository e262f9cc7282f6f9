' Maps ProtectedVinEntity onto the ProtectedVins table, fixing the key and each column's name, SQL
' type, nullability and length. The constructor holds all the settings, and they apply when an
' instance is registered with the model builder.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
  Public Class ProtectedVinEntityMap
    Inherits EntityTypeConfiguration(Of ProtectedVinEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AnonymousMethod)>
    Public Sub New()
      ' Primary Key
      ToTable("ProtectedVins")
      ' The Identity option below lets the database assign this key on insert, and EF reads the
      ' value back after saving.
      HasKey(Function(x) x.ProtectedVinId)

      ' Properties
      Me.Property(Function(x) x.ProtectedVinId).IsRequired() _
        .HasColumnName("ProtectedVinID") _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)

      ' This is the only required column apart from the key, stored as non-Unicode varchar of at
      ' most 25 characters.
      Me.Property(Function(x) x.Vin).IsRequired() _
        .HasColumnName("VIN") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(25)

      Me.Property(Function(x) x.StartDate).IsOptional() _
      .HasColumnName("StartDate") _
      .HasColumnType("datetime")

      Me.Property(Function(x) x.ExpirationDate).IsOptional() _
      .HasColumnName("ExpirationDate") _
      .HasColumnType("datetime")

      Me.Property(Function(x) x.Reason).IsOptional() _
      .HasColumnName("Reason") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(255)

      Me.Property(Function(x) x.UserId).IsOptional() _
      .HasColumnName("UserID") _
      .HasColumnType("int")

      Me.Property(Function(x) x.DateStamp).IsOptional() _
      .HasColumnName("DateStamp") _
      .HasColumnType("datetime")

    End Sub

  End Class
End Namespace
