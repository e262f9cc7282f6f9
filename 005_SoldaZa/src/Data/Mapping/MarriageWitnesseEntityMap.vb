Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps MarriageWitnesseEntity to the MarriageWitnesses table.
    ''' </summary>
    Public Class MarriageWitnesseEntityMap
        Inherits EntityTypeConfiguration(Of MarriageWitnesseEntity)

        ''' <summary>
        ''' Maps marriage witnesses, each holding a name of up to 100 non-Unicode characters and an
        ''' optional LicenseID.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("MarriageWitnesses")
            HasKey(Function(x) x.WitnessId)

            Me.Property(Function(x) x.WitnessId).HasColumnName("WitnessID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' LicenseID is a plain nullable int; this map declares no navigation or foreign key
            ' for it, so EF does not load anything through it.
            Me.Property(Function(x) x.LicenseId).HasColumnName("LicenseID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        End Sub

    End Class

End Namespace
