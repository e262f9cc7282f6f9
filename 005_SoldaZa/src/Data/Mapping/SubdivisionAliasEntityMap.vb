' Maps subdivision aliases to the SubdivisionAliases table. Each row has a database-generated
' AliasID, a required SubdivisionID and optional non-Unicode alias text of up to 100 characters.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
	Public Class SubdivisionAliasEntityMap
		Inherits EntityTypeConfiguration(Of SubdivisionAliasEntity)

		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ClassIsPoco)>
		Public Sub New()

			ToTable("SubdivisionAliases")

			HasKey(Function(x) x.AliasId)
			[Property](Function(x) x.AliasId).HasColumnName("AliasID").IsRequired() _
				.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' SubdivisionID is bound only as a plain required int column, with no relationship
			' configured for it.
			[Property](Function(x) x.SubdivisionId).HasColumnName("SubdivisionID").IsRequired().HasColumnType("int")
			[Property](Function(x) x.AliasText).HasColumnName("AliasText").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
		End Sub

	End Class

End Namespace
