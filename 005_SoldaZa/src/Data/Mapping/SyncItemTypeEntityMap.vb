' Maps sync item types to the SyncItemTypes table, with an application-assigned TypeID and a
' required TypeName of up to 50 characters.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

	Public Class SyncItemTypeEntityMap
		Inherits EntityTypeConfiguration(Of SyncItemTypeEntity)

		<ExcludeFromCodeCoverage>
		Public Sub New()

			' Table and Key Mapping
			HasKey(Function(t) t.TypeID)
			' No database generation: Entity Framework sends the TypeID set in code.
			[Property](Function(t) t.TypeID) _
				.IsRequired() _
				.HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
			[Property](Function(t) t.TypeName) _
				.IsRequired() _
				.HasMaxLength(50)

			' Table and Column Mapping
			ToTable("SyncItemTypes")
			' These calls extend the earlier configuration of the same properties instead of
			' replacing it.
			[Property](Function(t) t.TypeID).HasColumnName("TypeID")
			[Property](Function(t) t.TypeName).HasColumnName("TypeName")

		End Sub

	End Class

End Namespace
