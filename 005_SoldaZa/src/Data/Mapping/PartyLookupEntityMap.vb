Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps PartyLookupEntity to the PartyLookup table.
    ''' </summary>
    Public Class PartyLookupEntityMap
        Inherits EntityTypeConfiguration(Of PartyLookupEntity)

        ''' <summary>
        ''' Maps the party name lookup table, a list of names numbered by the database.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("PartyLookup")
            HasKey(Function(x) x.PartyLookupId)

            Me.Property(Function(x) x.PartyLookupId).HasColumnName("PartyLookupID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' PartyName accepts NULL and holds up to 100 non-Unicode characters, the same size as
            ' PartyName in PT55PartyNames.
            Me.Property(Function(x) x.PartyName).HasColumnName("PartyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        End Sub

    End Class

End Namespace
