' Maps AutoIndexFieldEntryEntity to the AutoIndexFieldEntries table, with FieldEntryID as the key.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
	Public Class AutoIndexFieldEntryEntityMap
		Inherits EntityTypeConfiguration(Of AutoIndexFieldEntryEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.FieldEntryID)
			' FieldName is configured twice, here and below. Both calls reach the same property
			' settings, so FieldName ends up required, at most 50 characters long and mapped to
			' the FieldName column.
			Me.Property(Function(t) t.FieldName).IsRequired().HasMaxLength(50)
			' Table & Column Mappings
			Me.ToTable("AutoIndexFieldEntries")
			Me.Property(Function(t) t.FieldEntryID).HasColumnName("FieldEntryID")
			Me.Property(Function(t) t.DocumentID).HasColumnName("DocumentID")
			Me.Property(Function(t) t.FieldName).HasColumnName("FieldName")
			Me.Property(Function(t) t.Confidence).HasColumnName("Confidence")
			Me.Property(Function(t) t.ItemID).HasColumnName("ItemID")
		End Sub
	End Class
End Namespace
