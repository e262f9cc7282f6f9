' Maps the section template entity onto the SectionTemplates table for Entity Framework's
' code-first model. The constructor holds every rule: the table name, an identity primary key, a
' Name column, and thirty-two short text columns in four groups of eight, each bound to an
' explicitly named varchar column. Entity Framework reads this configuration once, when it builds
' the model, not on each query. A mismatch with the real table therefore shows up as query or save
' errors, not at compile time.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
	Public Class SectionTemplateEntityMap
		Inherits EntityTypeConfiguration(Of SectionTemplateEntity)

		''' <summary>
		''' Tags the constructor for coverage exclusion with the ClassIsPoco reason from the
		''' project's own attribute library.
		''' </summary>
		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ClassIsPoco)>
		Public Sub New()

			' Naming the table explicitly stops Entity Framework's pluralizing convention from
			' deriving a name such as SectionTemplateEntities from the class name.
			ToTable("SectionTemplates")

			' SectionTemplateId alone is the primary key, so a context tracks and finds entities
			' by this value and cannot attach two instances with the same id.
			HasKey(Function(x) x.SectionTemplateId)
			' Identity means the database assigns the key: on insert Entity Framework leaves this
			' column out and copies the generated value into SectionTemplateId after SaveChanges.
			[Property](Function(x) x.SectionTemplateId).HasColumnName("SectionTemplateID").IsRequired() _
				.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' Name is a nullable varchar(40), and IsUnicode(False) makes its parameters
			' non-Unicode strings; a value of 41 or more characters is rejected on save.
			[Property](Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType(
				"varchar").HasMaxLength(40)
			' All thirty-two NW, NE, SW and SE columns share this shape: nullable, non-Unicode
			' varchar(4), with the column named as the property in upper case, so Nw1 maps to NW1.
			' 'ABCD' fits and 'ABCDE' fails on save. A new column needs both an entity property
			' and a line in this pattern.
			[Property](Function(x) x.Nw1).HasColumnName("NW1").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw2).HasColumnName("NW2").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw3).HasColumnName("NW3").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw4).HasColumnName("NW4").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw5).HasColumnName("NW5").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw6).HasColumnName("NW6").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw7).HasColumnName("NW7").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Nw8).HasColumnName("NW8").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			' The NE group repeats the same pattern for indices 1 to 8.
			[Property](Function(x) x.Ne1).HasColumnName("NE1").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne2).HasColumnName("NE2").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne3).HasColumnName("NE3").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne4).HasColumnName("NE4").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne5).HasColumnName("NE5").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne6).HasColumnName("NE6").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne7).HasColumnName("NE7").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Ne8).HasColumnName("NE8").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			' The SW group follows the same nullable varchar(4) rule.
			[Property](Function(x) x.Sw1).HasColumnName("SW1").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw2).HasColumnName("SW2").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw3).HasColumnName("SW3").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw4).HasColumnName("SW4").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw5).HasColumnName("SW5").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw6).HasColumnName("SW6").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw7).HasColumnName("SW7").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Sw8).HasColumnName("SW8").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			' The SE group is the last of the four, which brings the total to 4 × 8 = 32 columns.
			[Property](Function(x) x.Se1).HasColumnName("SE1").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se2).HasColumnName("SE2").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se3).HasColumnName("SE3").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se4).HasColumnName("SE4").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se5).HasColumnName("SE5").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se6).HasColumnName("SE6").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se7).HasColumnName("SE7").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
			[Property](Function(x) x.Se8).HasColumnName("SE8").IsOptional().IsUnicode(False).HasColumnType("varchar").
				HasMaxLength(4)
		End Sub

	End Class

End Namespace
