' Maps HistoricalIndexImageEntity to the HistoricalIndexImages table with an identity key and a
' required HistoricalIndexID int; this map sets up only that column and declares no relationship
' or foreign key for it.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty
Namespace Data.Mapping.iDocCounty

    Public Class HistoricalIndexImageEntityMap
        Inherits EntityTypeConfiguration(Of HistoricalIndexImageEntity)

        Public Sub New()
            Me.ToTable("HistoricalIndexImages")
            Me.HasKey(Function(x) x.HistoricalIndexImageId)

            'Table attributes
            Me.Property(Function(x) x.HistoricalIndexImageId).HasColumnName("HistoricalIndexImageID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.HistoricalIndexId).HasColumnName("HistoricalIndexID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.RelativePath).HasColumnName("RelativePath").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
            Me.Property(Function(x) x.Filename).HasColumnName("Filename").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(200)
            ' PageNumber is required here, while the Images map marks its PageNumber optional, so
            ' rows in this table must always carry a page number.
            Me.Property(Function(x) x.PageNumber).HasColumnName("PageNumber").IsRequired().HasColumnType("int")
        End Sub
    End Class
End Namespace
