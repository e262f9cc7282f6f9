' Maps sync processes to the SyncProcesses table, with a key supplied by the application and a
' required Name limited to 50 characters.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

	Public Class SyncProcessEntityMap
		Inherits EntityTypeConfiguration(Of SyncProcessEntity)

		<ExcludeFromCodeCoverage>
		Public Sub New()

			' Table and Key Mapping
			HasKey(Function(t) t.ProcessID)
			' Because generation is None, two new processes with the same ProcessID collide on the
			' key when saved.
			[Property](Function(t) t.ProcessID) _
				.IsRequired() _
				.HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
			[Property](Function(t) t.Name) _
				.IsRequired() _
				.HasMaxLength(50)

			' Table and Column Mapping
			ToTable("SyncProcesses")
			' Column names here match the property names exactly.
			[Property](Function(t) t.ProcessID).HasColumnName("ProcessID")
			[Property](Function(t) t.Name).HasColumnName("Name")

		End Sub

	End Class

End Namespace
