Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps StateEntity to the States table.
    ''' </summary>
    Public Class StateEntityMap
        Inherits EntityTypeConfiguration(Of StateEntity)

        ''' <summary>
        ''' Builds the Entity Framework mapping for StateEntity onto the States table, with StateID
        ''' as an identity key and three optional non-Unicode text columns.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("States")
            HasKey(Function(x) x.StateID)

            ' Identity means the database assigns StateID on insert, so a value set before saving
            ' is not written.
            Me.Property(Function(x) x.StateID).HasColumnName("StateID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Abbreviation is limited to two varchar characters and may be null.
            Me.Property(Function(x) x.Abbreviation).HasColumnName("Abbreviation").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Entry is mapped the same way as Name: optional varchar, up to 50 characters.
            Me.Property(Function(x) x.Entry).HasColumnName("Entry").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        End Sub

    End Class

End Namespace
