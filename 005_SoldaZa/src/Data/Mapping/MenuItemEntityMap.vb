Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps MenuItemEntity to the MenuItems table.
    ''' </summary>
    Public Class MenuItemEntityMap
        Inherits EntityTypeConfiguration(Of MenuItemEntity)

        ''' <summary>
        ''' Maps menu items; every column is NOT NULL, so a menu item must carry all of its fields
        ''' before it is saved, and its key comes from the code rather than the database.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("MenuItems")
            HasKey(Function(x) x.MenuItemID)

            ' The Seed writes MenuItemID from the MenuItems enum, with IDENTITY_INSERT on, so EF sends
            ' the value instead of leaving it to the identity column.
            Me.Property(Function(x) x.MenuItemID).HasColumnName("MenuItemID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            ' MenuItemTypeID is a plain required int; this map does not link it to MenuItemTypes.
            Me.Property(Function(x) x.MenuItemTypeID).HasColumnName("MenuItemTypeID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.DisplayText).HasColumnName("DisplayText").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.SecurityKey).HasColumnName("SecurityKey").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' LinkURL allows up to 500 characters; the other varchar fields stop at 50.
            Me.Property(Function(x) x.LinkURL).HasColumnName("LinkURL").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(500)
            Me.Property(Function(x) x.LookupDisplayText).HasColumnName("LookupDisplayText").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' OfficeState and ModuleKey are fixed two-character char columns, so SQL Server pads a
            ' one-character value such as "A" with a trailing space to "A ".
            Me.Property(Function(x) x.OfficeState).HasColumnName("OfficeState").IsRequired().IsUnicode(False).IsFixedLength().HasColumnType("char").HasMaxLength(2)
            Me.Property(Function(x) x.ModuleKey).HasColumnName("ModuleKey").IsRequired().IsUnicode(False).IsFixedLength().HasColumnType("char").HasMaxLength(2)
        End Sub

    End Class

End Namespace
