' Maps GIS API integration entries to the CountyGISAPIIntegration table. The key is
' IntegrationApiid rather than an Id property, and all four columns are required.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class CountyGISAPIIntegrationEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.CountyGISAPIIntegrationEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("CountyGISAPIIntegration")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.CountyGISAPIIntegrationEntity) x.IntegrationApiid)

            ' The key column is numeric rather than int. Identity generation means the database
            ' supplies its value on insert and EF reads it back after SaveChanges.
            [Property](Function(x As CountyGISAPIIntegrationEntity) x.IntegrationApiid).HasColumnName("IntegrationAPIID").IsRequired.HasColumnType("numeric").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            [Property](Function(x As CountyGISAPIIntegrationEntity) x.CountyId).HasColumnName("CountyID").IsRequired.HasColumnType("int")
            ' IPAddress is limited to 16 characters, one more than the 15 of a dotted IPv4 address
            ' such as 255.255.255.255.
            [Property](Function(x As CountyGISAPIIntegrationEntity) x.IpAddress).HasColumnName("IPAddress").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(16)
            [Property](Function(x As CountyGISAPIIntegrationEntity) x.KeyName).HasColumnName("KeyName").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        End Sub
#End Region
    End Class
End Namespace
