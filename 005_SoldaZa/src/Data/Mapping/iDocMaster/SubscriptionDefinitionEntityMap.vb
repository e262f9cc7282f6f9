' Maps SubscriptionDefinitionEntity onto the SubscriptionDefinitions table, naming the key and
' setting each column's name, SQL type, nullability and length. Besides the key, ShowGISLink is
' the only NOT NULL column. The rest accept NULL, including the flags and the view and print
' counts.
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Data.Entity
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
Public Class SubscriptionDefinitionEntityMap
    Inherits EntityTypeConfiguration(Of SubscriptionDefinitionEntity)

    Public Sub New()
        ' Table
        Me.ToTable("SubscriptionDefinitions")

        ' Primary Key
        Me.HasKey(Function(t) t.Id)

        '' Properties
        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().HasColumnType("nvarchar").HasMaxLength(64)
        Me.Property(Function(x) x.Price).HasColumnName("Price").IsOptional().HasColumnType("money").HasPrecision(19, 4)
        Me.Property(Function(x) x.Duration).HasColumnName("Duration").IsOptional().HasColumnType("int")
        ' DurationCode is char(1), fixed-length and non-Unicode, so it holds exactly one
        ' single-byte character. EF's default validation rejects a longer value on save.
        Me.Property(Function(x) x.DurationCode).HasColumnName("DurationCode").IsOptional().IsFixedLength().IsUnicode(False).HasColumnType("char").HasMaxLength(1)
        ' This column holds whole numbers only, unlike the decimal(18,2) column of the same name
        ' in PurchaseHistory.
        Me.Property(Function(x) x.CountySharePercent).HasColumnName("CountySharePercent").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.IncludedViews).HasColumnName("IncludedViews").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.IncludedPrints).HasColumnName("IncludedPrints").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.Private).HasColumnName("Private").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.AllowPreview).HasColumnName("AllowPreview").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.AllowAutoRenew).HasColumnName("AllowAutoRenew").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.AutoRenewByDefault).HasColumnName("AutoRenewByDefault").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.SubscriptionType).HasColumnName("SubscriptionType").IsOptional().HasColumnType("int")
        ' ReportName is non-Unicode varchar(50), so characters outside the database code page may
        ' not survive a save.
        Me.Property(Function(x) x.ReportName).HasColumnName("ReportName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        Me.Property(Function(x) x.Sort).HasColumnName("Sort").IsOptional().HasColumnType("int")
        Me.Property(Function(x) x.AllowPrintFromPreview).HasColumnName("AllowPrintFromPreview").IsOptional().HasColumnType("bit")
        Me.Property(Function(x) x.WatermarkImages).HasColumnName("WatermarkImages").IsOptional().HasColumnType("bit")
        ' The property ShowGisLink maps to a column spelled ShowGISLink. The explicit name keeps
        ' that capitalization, and the column is NOT NULL.
        Me.Property(Function(x) x.ShowGisLink).HasColumnName("ShowGISLink").IsRequired().HasColumnType("bit")
    End Sub
End Class
End Namespace
