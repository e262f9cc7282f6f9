' Maps the full XML of an electronic package onto the ePackageXML table. Each row pairs an
' identity key with a required package ID and the document stored in a SQL Server xml column.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Namespace Data.Mapping
  Public Class EPackageXmlEntityMap
    Inherits EntityTypeConfiguration(Of EPackageXmlEntity)

#Region " Constructor "
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityFrameworkMapping)>
    Public Sub New()
      'Primary key
      ToTable("ePackageXML")
      HasKey(Function(x) x.Id)

      'Properties
      Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
      Me.Property(Function(x) x.EPackageId).HasColumnName("ePackageID").IsRequired().HasColumnType("int")
      ' In an xml column, SQL Server parses the text on insert, so text that is not well-formed
      ' XML is rejected by the database.
      Me.Property(Function(x) x.FullXml).HasColumnName("FullXML").IsRequired().HasColumnType("xml")


    End Sub

#End Region

  End Class
End Namespace
