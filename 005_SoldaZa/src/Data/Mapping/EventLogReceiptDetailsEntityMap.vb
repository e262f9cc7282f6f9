' Entity Framework configuration that maps EventLogReceiptDetailsEntity to the
' EventLogReceiptDetails table, keyed by DetailID. Each row holds an entry ID, a field ID and a
' receipt item ID, plus an old value and a new value.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class EventLogReceiptDetailsEntityMap
    Inherits EntityTypeConfiguration(Of EventLogReceiptDetailsEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        HasKey(Function(t) t.DetailID)

        ' Field Properties
        Me.Property(Function(t) t.OldValue).HasMaxLength(50)
        ' OldValue and NewValue are both capped at 50 characters, so longer values do not fit
        ' their columns.
        Me.Property(Function(t) t.NewValue).HasMaxLength(50)

        ' Table & Column Mappings
        ToTable("EventLogReceiptDetails")
        Me.Property(Function(t) t.DetailID).HasColumnName("DetailID")
        Me.Property(Function(t) t.EntryID).HasColumnName("EntryID")
        Me.Property(Function(t) t.FieldID).HasColumnName("FieldID")
        Me.Property(Function(t) t.ReceiptItemID).HasColumnName("ReceiptItemID")
        Me.Property(Function(t) t.OldValue).HasColumnName("OldValue")
        Me.Property(Function(t) t.NewValue).HasColumnName("NewValue")

    End Sub
End Class
End Namespace
