' Maps stored images for documents in an electronic package onto the ePackageImages table. A row
' is identified by its own identity key and tied to a package and to a document position within
' it. It holds the image bytes, an image type code and page tracking text.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Namespace Data.Mapping
  Public Class EPackageImageEntityMap
    Inherits EntityTypeConfiguration(Of EPackageImageEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFrameworkMapping)>
    Public Sub New()
      'Primary key
      ToTable("ePackageImages")
      HasKey(Function(x) x.Id)

      'Properties
      Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      Me.Property(Function(x) x.EPackageId).HasColumnName("ePackageID").IsRequired().HasColumnType("int")
      Me.Property(Function(x) x.DocumentSequence).HasColumnName("DocumentSequence").IsRequired().HasColumnType("int")
      Me.Property(Function(x) x.ImageType).HasColumnName("ImageType").IsRequired().HasColumnType("int")
      ' The image bytes are required and stored as varbinary, so a row cannot be saved without
      ' content.
      Me.Property(Function(x) x.Image).HasColumnName("Image").IsRequired().HasColumnType("varbinary")
      ' The column name starts with a lowercase p, unlike the property name.
      Me.Property(Function(x) x.PackageAnnotationsLoaded).HasColumnName("packageAnnotationsLoaded").IsOptional().HasColumnType("bit")
      ' UserAddedPages is required non-Unicode text of at most 25 characters. An empty value is
      ' allowed, but Nothing fails validation.
      Me.Property(Function(x) x.UserAddedPages).HasColumnName("UserAddedPages").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(25)


    End Sub

#End Region

  End Class
End Namespace
