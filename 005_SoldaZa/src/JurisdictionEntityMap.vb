Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

''' <summary>
''' Only the identity key is required. The name and code may be null and hold up to 50 and 10
''' characters.
''' </summary>
Public Class JurisdictionEntityMap
    Inherits EntityTypeConfiguration(Of JurisdictionEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("Jurisdictions")
        Me.HasKey(Function(x) x.JurisdictionId)

        ' The database assigns JurisdictionID, so a value set before insert is not sent.
        Me.Property(Function(x) x.JurisdictionId).HasColumnName("JurisdictionID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.JurisdictionName).HasColumnName("JurisdictionName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.JurisdictionCode).HasColumnName("JurisdictionCode").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)

    End Sub
End Class
