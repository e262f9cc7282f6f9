' Entity Framework Code First configuration that maps AuditRecordEntity onto the AuditRecords
' table, keyed on RecordId. The constructor first sets lengths and Unicode flags on the text
' properties, then assigns the table and column names. Both passes configure the same property
' objects, so their order does not change the result. The mapping takes effect only once an
' instance is added to a model builder's configurations.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities.DocuproAuditing

Namespace Data.Mapping.DocuproAuditing
    Public Class AuditRecordEntityMap
        Inherits EntityTypeConfiguration(Of AuditRecordEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.RecordId)

            ' Properties
            Me.Property(Function(t) t.DatabaseName) _
                .HasMaxLength(128) _
                .IsUnicode(False)

            Me.Property(Function(t) t.TableName) _
                .HasMaxLength(128) _
                .IsUnicode(False)

            ' PrimaryKey allows up to 1000 non-Unicode characters, much longer than the 128
            ' allowed for the name columns.
            Me.Property(Function(t) t.PrimaryKey) _
                .HasMaxLength(1000) _
                .IsUnicode(False)

            Me.Property(Function(t) t.FieldName) _
                .HasMaxLength(128) _
                .IsUnicode(False)

            ' OldValue and NewValue get no length or Unicode setting, so Entity Framework's
            ' conventions for their type decide the column shape.
            Me.Property(Function(t) t.OldValue)

            Me.Property(Function(t) t.NewValue)

            ' IdentifyingField is the only length-limited text column here without
            ' IsUnicode(False), so it stays Unicode.
            Me.Property(Function(t) t.IdentifyingField) _
                .HasMaxLength(128)

            Me.Property(Function(t) t.UserName) _
                .HasMaxLength(128) _
                .IsUnicode(False)

            ' Table & Column Mappings
            Me.ToTable("AuditRecords")
            ' Every column name matches its property name, but stating it explicitly means
            ' renaming a property will not rename the column.
            Me.Property(Function(t) t.RecordId).HasColumnName("RecordId")
            Me.Property(Function(t) t.TypeId).HasColumnName("TypeId")
            Me.Property(Function(t) t.DatabaseName).HasColumnName("DatabaseName")
            Me.Property(Function(t) t.TableName).HasColumnName("TableName")
            Me.Property(Function(t) t.PrimaryKey).HasColumnName("PrimaryKey")
            Me.Property(Function(t) t.FieldName).HasColumnName("FieldName")
            Me.Property(Function(t) t.OldValue).HasColumnName("OldValue")
            Me.Property(Function(t) t.NewValue).HasColumnName("NewValue")
            Me.Property(Function(t) t.IdentifyingField).HasColumnName("IdentifyingField")
            Me.Property(Function(t) t.UserName).HasColumnName("UserName")
            Me.Property(Function(t) t.UpdateDate).HasColumnName("UpdateDate")

        End Sub
    End Class
End Namespace
