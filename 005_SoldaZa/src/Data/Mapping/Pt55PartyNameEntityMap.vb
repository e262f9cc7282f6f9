Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps Pt55PartyNameEntity to the PT55PartyNames table.
    ''' </summary>
    Public Class Pt55PartyNameEntityMap
        Inherits EntityTypeConfiguration(Of Pt55PartyNameEntity)

        ''' <summary>
        ''' Maps party names that belong to PT55 rows; since Pt55Id is not part of the key, one PT55
        ''' row can have several names.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("PT55PartyNames")
            HasKey(Function(x) x.Pt55PartyNameId)

            Me.Property(Function(x) x.Pt55PartyNameId).HasColumnName("PT55PartyNameID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Pt55Id points at the PT55 row by value only; no navigation or foreign key is
            ' configured here, and a NULL leaves the name unattached.
            Me.Property(Function(x) x.Pt55Id).HasColumnName("PT55ID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.PartyName).HasColumnName("PartyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        End Sub

    End Class

End Namespace
