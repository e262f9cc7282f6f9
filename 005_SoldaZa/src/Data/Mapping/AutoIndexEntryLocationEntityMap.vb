' Maps AutoIndexEntryLocationEntity to the AutoIndexEntryLocations table, giving only the key and
' the column names.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
	Public Class AutoIndexEntryLocationEntityMap
		Inherits EntityTypeConfiguration(Of AutoIndexEntryLocationEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.EntryLocationId)
			' Table & Column Mappings
			Me.ToTable("AutoIndexEntryLocations")
			' No types, lengths or nullability are set, so EF derives them from each property's
			' CLR type. If the key EntryLocationId is an integer, EF convention makes it database
			' generated.
			Me.Property(Function(t) t.EntryLocationId).HasColumnName("EntryLocationID")
			Me.Property(Function(t) t.FieldEntryId).HasColumnName("FieldEntryID")
			Me.Property(Function(t) t.FoundTop).HasColumnName("FoundTop")
			Me.Property(Function(t) t.FoundLeft).HasColumnName("FoundLeft")
			Me.Property(Function(t) t.FoundRight).HasColumnName("FoundRight")
			Me.Property(Function(t) t.FoundBottom).HasColumnName("FoundBottom")
			Me.Property(Function(t) t.FoundPage).HasColumnName("FoundPage")
		End Sub
	End Class
End Namespace
