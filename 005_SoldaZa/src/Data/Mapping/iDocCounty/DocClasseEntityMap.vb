' Maps DocumentClassEntity onto the DocClasses table, one class name per row, linked to a document
' through the DocID foreign key that DocumentEntityMap declares for DocumentClasses.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
  Public Class DocClasseEntityMap
    Inherits EntityTypeConfiguration(Of DocumentClassEntity)

    Public Sub New()

      ' Primary Key
      ToTable("DocClasses")
      HasKey(Function(x) x.DocClassId)

      ' Properties
      Me.Property(Function(x) x.DocClassId).IsRequired() _
        .HasColumnName("DocClassID") _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)

      ' This is optional so a row may exist without a document, and EF fills it in from the
      ' Documents relationship.
      Me.Property(Function(x) x.DocumentId).IsOptional() _
        .HasColumnName("DocID") _
        .HasColumnType("int")

      Me.Property(Function(x) x.ClassName).IsOptional() _
        .HasColumnName("ClassName") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(30)

    End Sub

  End Class
End Namespace
