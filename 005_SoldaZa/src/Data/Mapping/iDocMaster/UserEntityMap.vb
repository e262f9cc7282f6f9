Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class UserEntityMap
    Inherits EntityTypeConfiguration(Of UserEntity)

    ''' <summary>
    ''' Maps UserEntity onto Users with the columns of the county database's Users table; the key
    ''' is Id, as in the other master tables.
    ''' </summary>
    Public Sub New()
        ' Table
        Me.ToTable("Users")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.UserName).HasColumnName("UserName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
        Me.Property(Function(x) x.Password).HasColumnName("Password").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.FullName).HasColumnName("FullName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.Company).HasColumnName("Company").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.RoleId).HasColumnName("RoleId").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.Active).HasColumnName("Active").IsRequired().HasColumnType("bit")
    End Sub
End Class
End Namespace
