Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps RecorderTermHistoryEntity to the RecorderTermHistory table.
    ''' </summary>
    Public Class RecorderTermHistoryEntityMap
        Inherits EntityTypeConfiguration(Of RecorderTermHistoryEntity)

        ''' <summary>
        ''' Maps recorder term history: a name with an optional start and end datetime for each
        ''' term.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("RecorderTermHistory")
            HasKey(Function(x) x.RecorderTermHistoryId)

            Me.Property(Function(x) x.RecorderTermHistoryId).HasColumnName("RecorderTermHistoryID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            ' TermStart and TermEnd both accept NULL, and nothing here checks that the start comes
            ' before the end, so an open term can have no end.
            Me.Property(Function(x) x.TermStart).HasColumnName("TermStart").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.TermEnd).HasColumnName("TermEnd").IsOptional().HasColumnType("datetime")
        End Sub

    End Class

End Namespace
