' Maps GridViewTypeEntity to the GridViewTypes table. Its key uses DatabaseGeneratedOption.None,
' so each GridViewTypeID must be set by the caller before insert.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class GridViewTypeEntityMap
        Inherits EntityTypeConfiguration(Of GridViewTypeEntity)

        Public Sub New()

            ' Table
            Me.ToTable("GridViewTypes")

            ' Primary Key
            Me.HasKey(Function(x) x.GridViewTypeId)

            ' Columns
            Me.Property(Function(x) x.GridViewTypeId).HasColumnName("GridViewTypeID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            ' Name may be null and is limited to 25 non-Unicode characters.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)

        End Sub

    End Class

End Namespace
