' Maps AutoIndexPromptEntity to the AutoIndexPrompts table, keyed on PromptID, with PromptTypeID,
' FieldEntryID and DocID stored as plain columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
	Public Class AutoIndexPromptEntityMap
		Inherits EntityTypeConfiguration(Of AutoIndexPromptEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.PromptID)
			Me.Property(Function(t) t.FieldKey).IsRequired().HasMaxLength(50)
			' ValueFound has no IsRequired, so it may be null, but text beyond 250 characters
			' fails validation.
			Me.Property(Function(t) t.ValueFound).HasMaxLength(250)
			' Table & Column Mappings
			Me.ToTable("AutoIndexPrompts")
			Me.Property(Function(t) t.PromptID).HasColumnName("PromptID")
			Me.Property(Function(t) t.PromptTypeID).HasColumnName("PromptTypeID")
			Me.Property(Function(t) t.FieldKey).HasColumnName("FieldKey")
			Me.Property(Function(t) t.ValueFound).HasColumnName("ValueFound")
			Me.Property(Function(t) t.FieldEntryID).HasColumnName("FieldEntryID")
			' The column is named DocID, not DocumentID as in AutoIndexFieldEntries, so raw SQL
			' that joins the two tables must use different names.
			Me.Property(Function(t) t.DocumentID).HasColumnName("DocID")
			Me.Property(Function(t) t.Handled).HasColumnName("Handled")
		End Sub
	End Class
End Namespace
