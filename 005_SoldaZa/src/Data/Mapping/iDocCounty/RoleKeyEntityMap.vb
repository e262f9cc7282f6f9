' Maps role keys to the RoleKeys table. Each row pairs an optional RoleID with an optional KeyID
' string.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.Enums


Namespace Data.Mapping.iDocCounty
    Public Class RoleKeyEntityMap
        Inherits EntityTypeConfiguration(Of RoleKeyEntity)

        Sub New()
            ' Table & Column Mappings
            Me.ToTable("RoleKeys")

            ' Primary Key
            Me.HasKey(Function(x) x.RoleKeyId)

            ' Properties
            Me.Property(Function(x) x.RoleKeyId).HasColumnName("RoleKeyID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.RoleId).HasColumnName("RoleID").IsOptional().HasColumnType("int")
            ' KeyID is text up to 30 characters, not an int, even though its name ends in ID.
            Me.Property(Function(x) x.KeyId).HasColumnName("KeyID").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)

        End Sub

    End Class

End Namespace
