' Maps title brands to the TitleBrands table, with an identity ID, a one-character Alpha, an
' integer Code, a Name and an active flag.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
	Public Class TitleBrandEntityMap
		Inherits EntityTypeConfiguration(Of TitleBrandEntity)

		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ClassIsPoco)>
		Public Sub New()

			ToTable("TitleBrands")

			HasKey(Function(x) x.Id)
			[Property](Function(x) x.Id).HasColumnName("ID").IsRequired() _
				.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' Alpha holds at most one character: 'A' fits, while 'AB' fails on save.
			[Property](Function(x) x.Alpha).HasColumnName("Alpha").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(1)
			' Code is a nullable int column here, while the body type and color maps store Code as
			' varchar.
			[Property](Function(x) x.Code).HasColumnName("Code").IsOptional().HasColumnType("int")
			[Property](Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(30)
			' Active is a nullable bit column with no default set in this mapping.
			[Property](Function(x) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
		End Sub

	End Class

End Namespace
