' Maps temporary e-recording document field values to the TemporaryERecordingDocumentFields table.
' Each row is linked to a required field-type entity and is ordered by SequenceNumber within an
' ePackageId.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

	Public Class TemporaryERecordingDocumentFieldEntityMap
		Inherits EntityTypeConfiguration(Of TemporaryERecordingDocumentFieldEntity)

		<ExcludeFromCodeCoverage>
		Public Sub New()

			' Table and Key Mapping
			HasKey(Function(t) t.TemporaryERecordingFieldID)
			[Property](Function(t) t.TemporaryERecordingFieldID) _
				.HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' HasMaxLength(Nothing) sets no length limit, so with IsUnicode(False) the value maps
			' to an unbounded non-Unicode text column.
			[Property](Function(t) t.FieldValue) _
				.HasMaxLength(Nothing) _
				.IsUnicode(False)

			' Table and Column Mapping
			ToTable("TemporaryERecordingDocumentFields")
			[Property](Function(t) t.TemporaryERecordingFieldID).HasColumnName("TemporaryERecordingFieldID").IsRequired()
			[Property](Function(t) t.FieldValue).HasColumnName("FieldValue").IsRequired()
			[Property](Function(t) t.SequenceNumber).HasColumnName("SequenceNumber").IsRequired()
			' The property EPackageId is bound to a column spelled ePackageId.
			[Property](Function(t) t.EPackageId).HasColumnName("ePackageId").IsRequired()

			' Relationships
			HasRequired(Function(model) model.ERecordingDocTempFieldTypeEntity).WithMany().HasForeignKey(Function(parent) parent.ERecordingDocTempFieldID)

		End Sub

	End Class

End Namespace
