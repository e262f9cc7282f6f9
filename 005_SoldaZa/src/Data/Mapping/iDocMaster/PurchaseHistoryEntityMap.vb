' Maps PurchaseHistoryEntity onto the PurchaseHistory table, declaring the identity key and each
' column's name, SQL type, nullability and length. Apart from the key, HistoricalIndex is the only
' NOT NULL column, and every other property may be saved as NULL. Money amounts use money(19,4)
' while the county share percentage uses decimal(18,2), so the two scales differ.
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class PurchaseHistoryEntityMap
    Inherits EntityTypeConfiguration(Of PurchaseHistoryEntity)

    Public Sub New()
        ' Table
        Me.ToTable("PurchaseHistory")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.PurchaseType).HasColumnName("PurchaseType").IsOptional().HasColumnType("int")
        ' Product, DocNumber and Instrument are Unicode nvarchar with limits of 50, 20 and 70
        ' characters, and EF's default validation rejects longer values on save.
        Me.Property(Function(x) x.Product).HasColumnName("Product").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
        Me.Property(Function(x) x.SubscriptionId).HasColumnName("SubscriptionID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.DocId).HasColumnName("DocID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.DocNumber).HasColumnName("DocNumber").IsOptional().HasColumnType("nvarchar").HasMaxLength(20)
        Me.Property(Function(x) x.Instrument).HasColumnName("Instrument").IsOptional().HasColumnType("nvarchar").HasMaxLength(70)
        ' PurchasedOn and CreatedDate are optional datetime columns. Nothing saves as NULL, but a
        ' non-null DateTime before 1753 fails to save.
        Me.Property(Function(x) x.PurchasedOn).HasColumnName("PurchasedOn").IsOptional().HasColumnType("datetime")
        Me.Property(Function(x) x.Price).HasColumnName("Price").IsOptional().HasColumnType("money").HasPrecision(19, 4)
        ' decimal(18,2) keeps two decimal places, so 12.5 is stored as 12.50 and 12.345 loses its
        ' third decimal.
        Me.Property(Function(x) x.CountySharePercent).HasColumnName("CountySharePercent").IsOptional().HasColumnType("decimal").HasPrecision(18, 2)
        Me.Property(Function(x) x.CountyRevenue).HasColumnName("CountyRevenue").IsOptional().HasColumnType("money").HasPrecision(19, 4)
        Me.Property(Function(x) x.Fees).HasColumnName("Fees").IsOptional().HasColumnType("money").HasPrecision(19, 4)
        Me.Property(Function(x) x.IsSubscriber).HasColumnName("IsSubscriber").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.ImageId).HasColumnName("ImageID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.Page).HasColumnName("Page").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.CreatedDate).HasColumnName("CreatedDate").IsOptional().HasColumnType("datetime")
        Me.Property(Function(x) x.BatchNumber).HasColumnName("BatchNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.CardLast4).HasColumnName("CardLast4").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.HistoricalIndex).HasColumnName("HistoricalIndex").IsRequired().HasColumnType("bit")
    End Sub
End Class
End Namespace
