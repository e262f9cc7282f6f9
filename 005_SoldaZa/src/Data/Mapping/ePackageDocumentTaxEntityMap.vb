' Maps per-document tax figures for an electronic package onto the ePackageDocumentTaxes table. A
' row links to a package and a document through optional integer columns and holds five optional
' money amounts. Because every column except the key is optional, a row can carry only some of the
' figures.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Namespace Data.Mapping
  Public Class EPackageDocumentTaxEntityMap
    Inherits EntityTypeConfiguration(Of EPackageDocumentTaxEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFrameworkMapping)>
    Public Sub New()
      'Primary key
      ToTable("ePackageDocumentTaxes")
      HasKey(Function(x) x.Id)

      'Properties
      Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      ' The package ID and document sequence together locate a document within a package. DocID
      ' refers to a stored document, and any of the three may be absent.
      Me.Property(Function(x) x.EPackageId).HasColumnName("ePackageID").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.DocSequence).HasColumnName("DocSequence").IsOptional().HasColumnType("int")
      Me.Property(Function(x) x.DocumentID).HasColumnName("DocID").IsOptional().HasColumnType("int")
      ' A precision of 19 with 4 decimal places matches the range of SQL Server's money type, so
      ' the model's decimal facets agree with the column. The same setting repeats for each amount
      ' below.
      Me.Property(Function(x) x.Consideration).HasColumnName("Consideration").IsOptional().HasColumnType("money").HasPrecision(19, 4)
      Me.Property(Function(x) x.MortgageConsideration).HasColumnName("MortgageConsideration").IsOptional().HasColumnType("money").HasPrecision(19, 4)
      Me.Property(Function(x) x.DeedTax).HasColumnName("DeedTax").IsOptional().HasColumnType("money").HasPrecision(19, 4)
      Me.Property(Function(x) x.MortgageTax).HasColumnName("MortgageTax").IsOptional().HasColumnType("money").HasPrecision(19, 4)
      Me.Property(Function(x) x.PublicTrustTax).HasColumnName("PublicTrustTax").IsOptional().HasColumnType("money").HasPrecision(19, 4)


    End Sub

#End Region

  End Class
End Namespace
