Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Namespace Data.Mapping
  ''' <summary>
  ''' Configures Entity Framework to map EPackageStatusEntity to the ePackageStatus table, with an
  ''' identity integer key and an optional, non-Unicode status text of at most 150 characters.
  ''' </summary>
  Public Class EPackageStatusEntityMap
    Inherits EntityTypeConfiguration(Of EPackageStatusEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFrameworkMapping)>
    Public Sub New()
      'Primary key
      ToTable("ePackageStatus")
      ' StatusId is the key, and its StatusID column is an identity, so the database assigns the
      ' id when a row is inserted rather than taking it from the entity.
      HasKey(Function(x) x.StatusId)

      'Properties
      Me.Property(Function(x) x.StatusId).HasColumnName("StatusID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      ' A status row may have no text.
      Me.Property(Function(x) x.Status).HasColumnName("Status").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)


    End Sub

#End Region

  End Class
End Namespace
