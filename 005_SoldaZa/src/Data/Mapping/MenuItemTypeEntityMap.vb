Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps MenuItemTypeEntity to the MenuItemTypes table.
    ''' </summary>
    Public Class MenuItemTypeEntityMap
        Inherits EntityTypeConfiguration(Of MenuItemTypeEntity)

        ''' <summary>
        ''' Maps menu item types: an identity key and a required description.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("MenuItemTypes")
            HasKey(Function(x) x.MenuItemTypeID)

            Me.Property(Function(x) x.MenuItemTypeID).HasColumnName("MenuItemTypeID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Description is NOT NULL and limited to 25 non-Unicode characters, shorter than most
            ' text columns in these maps, so longer text won't fit.
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)
        End Sub

    End Class

End Namespace
