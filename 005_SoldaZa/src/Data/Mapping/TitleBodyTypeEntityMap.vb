' Maps title body types to the TitleBodyTypes table, with an identity ID, an optional short code
' and name, and two nullable bit flags.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
	Public Class TitleBodyTypeEntityMap
		Inherits EntityTypeConfiguration(Of TitleBodyTypeEntity)

		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ClassIsPoco)>
		Public Sub New()

			ToTable("TitleBodyTypes")

			HasKey(Function(x) x.Id)
			[Property](Function(x) x.Id).HasColumnName("ID").IsRequired() _
				.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' Code is a nullable non-Unicode varchar(6), so a seven-character code is rejected on
			' save.
			[Property](Function(x) x.Code).HasColumnName("Code").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(6)
			[Property](Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(30)
			' Active is a nullable bit, so a row may hold NULL as well as True or False.
			[Property](Function(x) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
			' The explicit name binds the UseVinCheck property to the column UseVINCheck, so
			' renaming the property leaves the column unchanged.
			[Property](Function(x) x.UseVinCheck).HasColumnName("UseVINCheck").IsOptional().HasColumnType("bit")
		End Sub

	End Class

End Namespace
