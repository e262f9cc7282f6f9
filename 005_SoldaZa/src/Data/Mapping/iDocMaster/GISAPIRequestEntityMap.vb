' Maps GIS API request records to the GISAPIRequests table. Apart from the identity Id, every
' column is required, so a request row cannot be saved with any of them null.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class GISAPIRequestEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.GISAPIRequestEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("GISAPIRequests")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.GISAPIRequestEntity) x.Id)

            [Property](Function(x As GISAPIRequestEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' CountyKey is varchar(32), the same type and length as the Counties Key column, so
            ' any stored county Key fits here.
            [Property](Function(x As GISAPIRequestEntity) x.CountyKey).HasColumnName("CountyKey").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(32)
            ' 15 characters is exactly the length of the longest dotted IPv4 address,
            ' 255.255.255.255. Longer text fails validation.
            [Property](Function(x As GISAPIRequestEntity) x.IpAddress).HasColumnName("IPAddress").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
            [Property](Function(x As GISAPIRequestEntity) x.EncryptedDocumentId).HasColumnName("EncryptedDocumentID").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(500)
            [Property](Function(x As GISAPIRequestEntity) x.DocumentId).HasColumnName("DocumentID").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            ' The SQL Server datetime range cannot hold DateTime.MinValue, so an unset TimeStamp
            ' fails on save.
            [Property](Function(x As GISAPIRequestEntity) x.TimeStamp).HasColumnName("TimeStamp").IsRequired.HasColumnType("datetime")
        End Sub
#End Region
    End Class
End Namespace
