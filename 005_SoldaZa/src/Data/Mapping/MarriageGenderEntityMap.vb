Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps MarriageGenderEntity to the MarriageGenders table.
    ''' </summary>
    Public Class MarriageGenderEntityMap
        Inherits EntityTypeConfiguration(Of MarriageGenderEntity)

        ''' <summary>
        ''' Maps the marriage gender list: an identity key plus display and export text.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("MarriageGenders")
            HasKey(Function(x) x.MarriageGenderId)

            Me.Property(Function(x) x.MarriageGenderId).HasColumnName("MarriageGenderID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Unlike most string columns in these maps, DisplayText and ExportValue are nvarchar,
            ' so they keep Unicode text; the display text stops at 50 characters and the export
            ' value at 10.
            Me.Property(Function(x) x.DisplayText).HasColumnName("DisplayText").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
            Me.Property(Function(x) x.ExportValue).HasColumnName("ExportValue").IsOptional().HasColumnType("nvarchar").HasMaxLength(10)
        End Sub

    End Class

End Namespace
