' Maps user accounts to the Users table. The key is an identity UserID. All text fields are
' optional non-Unicode varchar, while Active is a required bit.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.Enums


Namespace Data.Mapping.iDocCounty
  Public Class UserEntityMap
    Inherits EntityTypeConfiguration(Of UserEntity)

    Sub New()
      ' Table & Column Mappings
      Me.ToTable("Users")

      ' Primary Key
      Me.HasKey(Function(x) x.UserId)

      ' Properties
      Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
      Me.Property(Function(x) x.UserName).HasColumnName("UserName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
      Me.Property(Function(x) x.Password).HasColumnName("Password").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.FullName).HasColumnName("FullName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      Me.Property(Function(x) x.Company).HasColumnName("Company").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
      ' The column name is "RoleId", in a different case from the "RoleID" used in Roles and
      ' RoleKeys. It is nullable, so a user need not have a role.
      Me.Property(Function(x) x.RoleId).HasColumnName("RoleId").IsOptional().HasColumnType("int")
      ' Active is the only required non-key column, so every saved user has an explicit true or
      ' false.
      Me.Property(Function(x) x.Active).HasColumnName("Active").IsRequired().HasColumnType("bit")

    End Sub

  End Class


End Namespace
