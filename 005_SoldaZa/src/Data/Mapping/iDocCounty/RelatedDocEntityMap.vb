' Maps documents related to a document to the RelatedDocs table. Each row holds an optional
' document id, a document number, book and page, two release flags and a VolCert value.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration

Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
  Public Class RelatedDocEntityMap
    Inherits EntityTypeConfiguration(Of RelatedDocumentEntity)

    Sub New()
      ' Table & Column Mappings
      Me.ToTable("RelatedDocs")

      ' Primary Key
      Me.HasKey(Function(x) x.RelatedId)

      ' Properties
      Me.Property(Function(x) x.RelatedId).HasColumnName("RelatedID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
      Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
      ' DocumentNumber maps to column "DocNumber". Its 20-character limit is shorter than the 50
      ' used for DocNumber in Activities.
      Me.Property(Function(x) x.DocumentNumber).HasColumnName("DocNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
      Me.Property(Function(x) x.Book).HasColumnName("Book").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
      Me.Property(Function(x) x.Page).HasColumnName("Page").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
      ' These optional bit columns can hold null as well as true or false, so a missing flag is
      ' distinct from False.
      Me.Property(Function(x) x.PartialRelease).HasColumnName("PartialRelease").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.FullRelease).HasColumnName("FullRelease").IsOptional().HasColumnType("bit")
      Me.Property(Function(x) x.VolCert).HasColumnName("VolCert").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)

    End Sub

  End Class
End Namespace
