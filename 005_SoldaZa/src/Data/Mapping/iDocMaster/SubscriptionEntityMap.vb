' Maps SubscriptionEntity onto the Subscriptions table, setting the identity key and each column's
' name, SQL type, nullability and length. Besides the key, AccountID, CountyID, AutoRenew,
' RemainingViews and RemainingPrints are NOT NULL. The date columns, price, definition id and the
' other flags accept NULL.
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class SubscriptionEntityMap
    Inherits EntityTypeConfiguration(Of SubscriptionEntity)

    Public Sub New()
        ' Table
        Me.ToTable("Subscriptions")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.AccountId).HasColumnName("AccountID").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsRequired().HasColumnType("int")
        ' SubscriptionDefinitionID is an optional int, so a subscription row can be saved without
        ' any definition id.
        Me.Property(Function(x) x.SubscriptionDefinitionId).HasColumnName("SubscriptionDefinitionID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.PurchasedOn).HasColumnName("PurchasedOn").IsOptional().HasColumnType("datetime")
        ' StartsOn and ExpiresOn are independent nullable datetime columns, and this mapping
        ' enforces no ordering between them.
        Me.Property(Function(x) x.StartsOn).HasColumnName("StartsOn").IsOptional().HasColumnType("datetime")
        Me.Property(Function(x) x.ExpiresOn).HasColumnName("ExpiresOn").IsOptional().HasColumnType("datetime")
        Me.Property(Function(x) x.PaidOn).HasColumnName("PaidOn").IsOptional().HasColumnType("datetime")
        ' money(19,4) keeps four decimal places, so a price of 9.99 reads back as 9.9900 in SQL.
        Me.Property(Function(x) x.Price).HasColumnName("Price").IsOptional().HasColumnType("money").HasPrecision(19, 4)
        Me.Property(Function(x) x.AutoRenew).HasColumnName("AutoRenew").IsRequired().HasColumnType("bit")
        ' RemainingViews and RemainingPrints are required ints, so every row stores a number for
        ' each, never NULL.
        Me.Property(Function(x) x.RemainingViews).HasColumnName("RemainingViews").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.RemainingPrints).HasColumnName("RemainingPrints").IsRequired().HasColumnType("int")
        Me.Property(Function(x) x.AllowPreview).HasColumnName("AllowPreview").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.RenewalReminderSent).HasColumnName("RenewalReminderSent").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.RenewalComplete).HasColumnName("RenewalComplete").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.ReversalDate).HasColumnName("ReversalDate").IsOptional().HasColumnType("datetime")
        Me.Property(Function(x) x.AllowPrintFromPreview).HasColumnName("AllowPrintFromPreview").IsOptional().HasColumnType("bit")
        ' BatchNumber and CardLast4 match the non-Unicode varchar(15) columns of the purchase
        ' tables, and EF's default validation rejects longer strings.
        Me.Property(Function(x) x.BatchNumber).HasColumnName("BatchNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.CardLast4).HasColumnName("CardLast4").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
    End Sub
End Class
End Namespace
