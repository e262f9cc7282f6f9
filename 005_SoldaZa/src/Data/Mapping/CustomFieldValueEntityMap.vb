' Maps CustomFieldValueEntity to the CustomFieldValues table. It stores a value of up to 256
' characters, keyed by FieldValueId and linked by ID columns to a field (FieldID) and a document
' (DocID).
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class CustomFieldValueEntityMap
        Inherits EntityTypeConfiguration(Of CustomFieldValueEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.FieldValueId)

            ' Properties
            Me.Property(Function(t) t.FieldValue).
                HasMaxLength(256)

            ' Table & Column Mappings
            Me.ToTable("CustomFieldValues")
            Me.Property(Function(t) t.FieldValueId).HasColumnName("FieldValueID")
            ' FieldId and DocumentId are mapped only as columns, with no navigation properties or
            ' foreign keys declared, so keeping them consistent is left to the database or the
            ' calling code.
            Me.Property(Function(t) t.FieldId).HasColumnName("FieldID")
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.FieldValue).HasColumnName("FieldValue")

        End Sub

    End Class
End Namespace
