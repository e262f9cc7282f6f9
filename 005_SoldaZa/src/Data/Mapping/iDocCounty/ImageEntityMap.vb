' Maps ImageEntity to the Images table with an identity ImageID key, an optional DocID and short
' non-Unicode path and file name columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty
Namespace Data.Mapping.iDocCounty

    Public Class ImageEntityMap
        Inherits EntityTypeConfiguration(Of ImageEntity)

        Public Sub New()
            Me.ToTable("Images")
            Me.HasKey(Function(x) x.ImageId)

            'Table attributes
            Me.Property(Function(x) x.ImageId).HasColumnName("ImageID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.DocId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            ' Neither IsRequired nor IsOptional is called, so nullability follows the property's
            ' CLR type: a plain Integer maps to NOT NULL and a nullable one allows NULL.
            Me.Property(Function(x) x.DocumentProImageId).HasColumnName("DocumentProImageId").HasColumnType("int")
            Me.Property(Function(x) x.RelativePath).HasColumnName("RelativePath").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Capped at 50 characters, like RelativePath.
            Me.Property(Function(x) x.Filename).HasColumnName("Filename").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.PageNumber).HasColumnName("PageNumber").IsOptional().HasColumnType("int")
        End Sub
    End Class
End Namespace
