Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ImageEntity to the Images table.
    ''' </summary>
    Public Class ImageEntityMap
        Inherits EntityTypeConfiguration(Of ImageEntity)

        ''' <summary>
        ''' Sets how image rows are read and written: the key is assigned by the database, every
        ''' other column accepts NULL, and one property is stored under a different column name.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("Images")
            HasKey(Function(x) x.ImageId)

            Me.Property(Function(x) x.ImageId).HasColumnName("ImageID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocumentId is stored in the DocID column; renaming either side without updating this
            ' call breaks queries and saves.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.HistoricalIndexId).HasColumnName("HistoricalIndexID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.PageNumber).HasColumnName("PageNumber").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.ImageTypeId).HasColumnName("ImageTypeID").IsOptional().HasColumnType("int")
            ' RelativePath and Filename are each capped at 50 non-Unicode characters, so a longer
            ' path or file name doesn't fit the column.
            Me.Property(Function(x) x.RelativePath).HasColumnName("RelativePath").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.Filename).HasColumnName("Filename").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' This map gives neither LastModified nor ModifiedDate a generated option, so EF
            ' writes whatever value the entity holds.
            Me.Property(Function(x) x.LastModified).HasColumnName("LastModified").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.ModifiedDate).HasColumnName("ModifiedDate").IsOptional().HasColumnType("datetime")
        End Sub

    End Class

End Namespace
