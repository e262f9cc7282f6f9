' Maps roles to the Roles table: an identity RoleID plus optional name and description stored as
' non-Unicode varchar.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.Enums


Namespace Data.Mapping.iDocCounty
    Public Class RoleEntityMap
        Inherits EntityTypeConfiguration(Of RoleEntity)

        Sub New()
            ' Table & Column Mappings
            Me.ToTable("Roles")

            ' Primary Key
            Me.HasKey(Function(x) x.RoleId)

            ' Properties
            Me.Property(Function(x) x.RoleId).HasColumnName("RoleID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Both text columns are nullable, so a role may be saved with no name. A name over 20
            ' characters fails validation.
            Me.Property(Function(x) x.RoleName).HasColumnName("RoleName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(125)

        End Sub

    End Class

End Namespace
