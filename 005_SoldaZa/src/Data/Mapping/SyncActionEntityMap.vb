' Maps sync actions to the SyncActions table, with a key the application assigns and a required
' description of at most 50 characters.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

	Public Class SyncActionEntityMap
		Inherits EntityTypeConfiguration(Of SyncActionEntity)

		<ExcludeFromCodeCoverage>
		Public Sub New()

			' Table and Key Mapping
			HasKey(Function(t) t.ActionID)
			' DatabaseGeneratedOption.None turns off database generation, so the caller must set
			' ActionID before insert.
			[Property](Function(t) t.ActionID) _
				.IsRequired() _
				.HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
			[Property](Function(t) t.ActionDescription) _
				.IsRequired() _
				.HasMaxLength(50)

			' Table and Column Mapping
			ToTable("SyncActions")
			' Configuring a property a second time adds to its earlier settings, so the column
			' name joins IsRequired and the length limit.
			[Property](Function(t) t.ActionID).HasColumnName("ActionID")
			[Property](Function(t) t.ActionDescription).HasColumnName("ActionDescription")

		End Sub

	End Class

End Namespace
