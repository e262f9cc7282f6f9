' Maps title colors to the TitleColors table, with an identity ID, a short code, a name and a
' nullable active flag.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
	Public Class TitleColorEntityMap
		Inherits EntityTypeConfiguration(Of TitleColorEntity)

		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ClassIsPoco)>
		Public Sub New()

			ToTable("TitleColors")

			HasKey(Function(x) x.Id)
			[Property](Function(x) x.Id).HasColumnName("ID").IsRequired() _
				.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' Code allows five non-Unicode characters and Name allows thirty, and both columns
			' accept NULL.
			[Property](Function(x) x.Code).HasColumnName("Code").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(5)
			[Property](Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(30)
			' Active is a nullable bit, so filters on it must handle NULL as well as True and
			' False.
			[Property](Function(x) x.Active).HasColumnName("Active").IsOptional().HasColumnType("bit")
		End Sub

	End Class

End Namespace
