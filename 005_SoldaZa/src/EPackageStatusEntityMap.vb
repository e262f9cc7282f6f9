Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

''' <summary>
''' Maps EPackageStatusEntity to the ePackageStatus table.
''' </summary>
Public Class EPackageStatusEntityMap
    Inherits EntityTypeConfiguration(Of EPackageStatusEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("ePackageStatus")
        Me.HasKey(Function(x) x.StatusId)

        ' The database assigns StatusID on insert. Status may be null and holds at most 150
        ' characters.
        Me.Property(Function(x) x.StatusId).HasColumnName("StatusID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.Status).HasColumnName("Status").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
    End Sub
End Class
