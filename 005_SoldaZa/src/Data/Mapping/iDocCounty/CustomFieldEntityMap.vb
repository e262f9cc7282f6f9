' Maps CustomFieldEntity onto the CustomFields table, one field name and value per row, attached
' to a document through DocID, the foreign key declared in DocumentEntityMap.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
  Public Class CustomFieldEntityMap
    Inherits EntityTypeConfiguration(Of CustomFieldEntity)

    Public Sub New()

      ' Primary Key
      ToTable("CustomFields")
      HasKey(Function(x) x.CustomFieldId)

      ' Properties
      Me.Property(Function(x) x.CustomFieldId).IsRequired() _
        .HasColumnName("CustomFieldID") _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)

      ' This is nullable to match the optional relationship from Documents, and a row with no
      ' DocID belongs to no document.
      Me.Property(Function(x) x.DocumentId).IsOptional() _
        .HasColumnName("DocID") _
        .HasColumnType("int")

      Me.Property(Function(x) x.FieldName).IsOptional() _
        .HasColumnName("FieldName") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(30)

      ' Values are non-Unicode text of up to 256 characters, and names are limited to 30.
      Me.Property(Function(x) x.FieldValue).IsOptional() _
        .HasColumnName("FieldValue") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(256)

    End Sub

  End Class
End Namespace
