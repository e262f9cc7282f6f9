' Maps CustomFieldEntity to the CustomFields table. FieldId is a database-generated key, FieldName
' and FieldType are length-capped, and the group, length, list values and sort order are plain
' columns.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class CustomFieldEntityMap
        Inherits EntityTypeConfiguration(Of CustomFieldEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.FieldId)

            ' Properties
            Me.Property(Function(t) t.FieldName).
                HasMaxLength(30)

            ' FieldType may hold at most four characters.
            Me.Property(Function(t) t.FieldType).
                HasMaxLength(4)

            ' With Identity, the database assigns FieldId on insert, so a value set on a new
            ' entity is not sent and the generated key is copied back after SaveChanges.
            Me.Property(Function(t) t.FieldId).HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

            ' Table & Column Mappings
            Me.ToTable("CustomFields")
            Me.Property(Function(t) t.FieldId).HasColumnName("FieldID")
            ' FieldGroupId is only a column here, because no relationship to a group entity is
            ' configured.
            Me.Property(Function(t) t.FieldGroupId).HasColumnName("FieldGroupID")
            Me.Property(Function(t) t.FieldName).HasColumnName("FieldName")
            Me.Property(Function(t) t.FieldType).HasColumnName("FieldType")
            ' MaxLength is an ordinary data column of the entity, and nothing in this map uses it
            ' to limit string lengths.
            Me.Property(Function(t) t.MaxLength).HasColumnName("MaxLength")
            Me.Property(Function(t) t.ListValues).HasColumnName("ListValues")
            Me.Property(Function(t) t.SortOrder).HasColumnName("SortOrder")

        End Sub

    End Class
End Namespace
