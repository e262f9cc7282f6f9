' Maps race lookup entries to the MarriageRaces table, with RaceID as the key, Race text capped at
' 50 characters, and an explicit column for each property.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

  Public Class MarriageRaceEntityMap
    Inherits EntityTypeConfiguration(Of MarriageRaceEntity)

    <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Sub New()

      'Primary Key
      Me.HasKey(Function(t) t.RaceID)

      'Properties
      Me.Property(Function(t) t.Race).HasMaxLength(50)
      Me.ToTable("MarriageRaces")

      'Table & Column Mappings
      Me.Property(Function(t) t.RaceID).HasColumnName("RaceID")
      Me.Property(Function(t) t.Race).HasColumnName("Race")
      Me.Property(Function(t) t.Active).HasColumnName("Active")
      ' IsRequired does nothing more for a non-nullable value type, but for a nullable type it
      ' makes the column NOT NULL and rejects Nothing on save.
      Me.Property(Function(t) t.AdditionalRace).HasColumnName("AdditionalRace").IsRequired()
      Me.Property(Function(t) t.ExportValue).HasColumnName("ExportValue")
      Me.Property(Function(t) t.SortOrder).HasColumnName("SortOrder").IsRequired()

    End Sub

  End Class

End Namespace
