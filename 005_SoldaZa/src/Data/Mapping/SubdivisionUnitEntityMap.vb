Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps SubdivisionUnitEntity to the SubdivisionUnits table.
    ''' </summary>
    Public Class SubdivisionUnitEntityMap
        Inherits EntityTypeConfiguration(Of SubdivisionUnitEntity)

        ''' <summary>
        ''' Maps a unit of a subdivision: an identity key, an optional subdivision id and an
        ''' optional unit label.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("SubdivisionUnits")
            HasKey(Function(x) x.SubdivisionUnitId)

            Me.Property(Function(x) x.SubdivisionUnitId).HasColumnName("SubdivisionUnitID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' SubdivisionId is a nullable int with no relationship configured here, so EF treats
            ' it as a plain column.
            Me.Property(Function(x) x.SubdivisionId).HasColumnName("SubdivisionID").IsOptional().HasColumnType("int")
            ' Unit is non-Unicode varchar of at most 20 characters.
            Me.Property(Function(x) x.Unit).HasColumnName("Unit").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
        End Sub

    End Class

End Namespace
