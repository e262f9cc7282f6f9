' Maps ProductPurchaseEntity onto the ProductPurchases table, setting the key and each column's
' name, SQL type, nullability and length in the constructor. Required columns become NOT NULL, and
' optional ones accept NULL.
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class ProductPurchaseEntityMap
    Inherits EntityTypeConfiguration(Of ProductPurchaseEntity)

    Public Sub New()
        ' Table
        Me.ToTable("ProductPurchases")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.SubscriptionId).HasColumnName("SubscriptionID").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.SubscriptionProductId).HasColumnName("SubscriptionProductID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.PurchasingUserId).HasColumnName("PurchasingUserID").IsRequired().HasColumnType("int")
        ' SQL datetime starts at the year 1753, so an unset DateTime (MinValue, year 1) in this
        ' required column fails on save instead of storing a default.
        Me.Property(Function(x) x.PurchasedOn).HasColumnName("PurchasedOn").IsRequired().HasColumnType("datetime")
        Me.Property(Function(x) x.PaidOn).HasColumnName("PaidOn").IsOptional().HasColumnType("datetime")
        ' money with precision 19 and scale 4 keeps four decimal places, so 12.345678 comes back
        ' with only four, not six.
        Me.Property(Function(x) x.Price).HasColumnName("Price").IsOptional().HasColumnType("money").HasPrecision(19, 4)
        Me.Property(Function(x) x.ItemId).HasColumnName("ItemID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.ItemType).HasColumnName("ItemType").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.ReversalDate).HasColumnName("ReversalDate").IsOptional().HasColumnType("datetime")
        ' BatchNumber and CardLast4 are non-Unicode varchar(15), and EF's default validation
        ' rejects longer strings on save.
        Me.Property(Function(x) x.BatchNumber).HasColumnName("BatchNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.CardLast4).HasColumnName("CardLast4").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.HistoricalIndex).HasColumnName("HistoricalIndex").IsRequired().HasColumnType("bit")
    End Sub
End Class
End Namespace
