' Maps orders to the Orders table with an identity Id key. Batch number, payment time and card
' text are all optional.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class OrderEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.OrderEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("Orders")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.OrderEntity) x.Id)

            [Property](Function(x As OrderEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' BatchNumber and CardLast4 each allow up to 15 non-Unicode characters, a limit EF
            ' validation enforces on save.
            [Property](Function(x As OrderEntity) x.BatchNumber).HasColumnName("BatchNumber").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
            ' PaidOn is a nullable datetime, so an order row can be saved with no payment time.
            [Property](Function(x As OrderEntity) x.PaidOn).HasColumnName("PaidOn").IsOptional.HasColumnType("datetime")
            [Property](Function(x As OrderEntity) x.CardLast4).HasColumnName("CardLast4").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        End Sub
#End Region
    End Class
End Namespace
