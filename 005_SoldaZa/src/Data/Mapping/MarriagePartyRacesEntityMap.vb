' Maps MarriagePartyRacesEntity to MarriagePartyRaces, a link table in which each row pairs one
' party with one race and optional text. This lets a party hold several races, rather than only
' the single RaceID column on MarriageParties.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

  Public Class MarriagePartyRacesEntityMap
    Inherits EntityTypeConfiguration(Of MarriagePartyRacesEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleGetterSetter)>
    Public Sub New()

      Me.ToTable("MarriagePartyRaces")
      Me.HasKey(Function(x) x.MarriagePartyRaceID)

      Me.Property(Function(x) x.MarriagePartyRaceID).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
      Me.Property(Function(x) x.PartyID).HasColumnName("PartyID").IsRequired().HasColumnType("int")
      Me.Property(Function(x) x.RaceID).HasColumnName("RaceID").IsRequired().HasColumnType("int")
      Me.Property(Function(x) x.AdditionalRaceText).HasColumnName("AdditionalRaceText").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)

      ' WithMany() with no argument adds no collection on the party or race side. The only key is
      ' ID, so nothing here stops the same party and race from being linked twice.
      Me.HasRequired(Function(model) model.PartyEntity).WithMany().HasForeignKey(Function(model) model.PartyID)
      Me.HasRequired(Function(model) model.RaceEntity).WithMany().HasForeignKey(Function(model) model.RaceID)

    End Sub

  End Class

End Namespace
