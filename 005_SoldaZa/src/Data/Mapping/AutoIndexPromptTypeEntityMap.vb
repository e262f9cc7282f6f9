' Maps AutoIndexPromptTypeEntity to the AutoIndexPromptTypes table. Its PromptTypeID values are
' chosen by the application rather than the database, and its four text columns have length
' limits.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities
Namespace Data.Mapping
	Public Class AutoIndexPromptTypeEntityMap
		Inherits EntityTypeConfiguration(Of AutoIndexPromptTypeEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
			' Primary Key
			Me.HasKey(Function(t) t.PromptTypeID)
			' If PromptTypeID is an integer, EF convention would otherwise make it an identity
			' column. None means each insert must carry an explicit PromptTypeID, and reusing a
			' value violates the primary key.
			Me.Property(Function(t) t.PromptTypeID).HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
			Me.Property(Function(t) t.Prompt).HasMaxLength(255)
			Me.Property(Function(t) t.DialogForm).HasMaxLength(75)
			Me.Property(Function(t) t.Title).HasMaxLength(75)
			Me.Property(Function(t) t.AlertControl).HasMaxLength(75)
			' Table & Column Mappings
			Me.ToTable("AutoIndexPromptTypes")
			Me.Property(Function(t) t.PromptTypeID).HasColumnName("PromptTypeID")
			Me.Property(Function(t) t.Prompt).HasColumnName("Prompt")
			Me.Property(Function(t) t.DialogForm).HasColumnName("DialogForm")
			Me.Property(Function(t) t.Title).HasColumnName("Title")
			Me.Property(Function(t) t.AlertControl).HasColumnName("AlertControl")
		End Sub
	End Class
End Namespace
