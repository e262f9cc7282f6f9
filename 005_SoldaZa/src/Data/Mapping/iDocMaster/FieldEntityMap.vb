' Maps field definitions to the Fields table with an identity Id key and two optional non-Unicode
' text columns.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class FieldEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.FieldEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("Fields")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.FieldEntity) x.Id)

            [Property](Function(x As FieldEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Name allows up to 50 characters and InternalKey up to 30, and both accept NULL. EF
            ' validation rejects longer values before any SQL is sent.
            [Property](Function(x As FieldEntity) x.Name).HasColumnName("Name").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            [Property](Function(x As FieldEntity) x.InternalKey).HasColumnName("InternalKey").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
        End Sub
#End Region
    End Class
End Namespace
