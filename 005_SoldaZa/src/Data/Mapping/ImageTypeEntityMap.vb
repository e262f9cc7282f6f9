Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ImageTypeEntity to the ImageTypes table.
    ''' </summary>
    Public Class ImageTypeEntityMap
        Inherits EntityTypeConfiguration(Of ImageTypeEntity)

        ''' <summary>
        ''' Maps image types with a database-assigned key and three nullable columns: a name of up
        ''' to 50 non-Unicode characters and two bit flags.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ImageTypes")
            HasKey(Function(x) x.ImageTypeId)

            Me.Property(Function(x) x.ImageTypeId).HasColumnName("ImageTypeID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' IsPrivate and ExportToiDoc accept NULL, so a row can hold neither true nor false for
            ' these flags.
            Me.Property(Function(x) x.IsPrivate).HasColumnName("IsPrivate").IsOptional().HasColumnType("bit")
            Me.Property(Function(x) x.ExportToiDoc).HasColumnName("ExportToiDoc").IsOptional().HasColumnType("bit")
        End Sub

    End Class

End Namespace
