' Configures how Entity Framework maps county records to the Counties table. The constructor names
' the table and sets Id as the store-generated primary key. It then pins each property to an
' explicit column name, SQL type, nullability and length. These settings take effect once an
' instance is added to a DbModelBuilder's configurations. The lengths also act as limits that EF
' validation checks on SaveChanges.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class CountyEntityMap
        Inherits System.Data.Entity.ModelConfiguration.EntityTypeConfiguration(Of DocuProCommon.Entities.iDocMaster.CountyEntity)
#Region "Constructors"
        Public Sub New()
            ToTable("Counties")

            HasKey(Function(x As DocuProCommon.Entities.iDocMaster.CountyEntity) x.Id)

            ' Identity means the database assigns the value on insert: EF leaves Id out of the
            ' INSERT and copies the generated number back into it after SaveChanges.
            [Property](Function(x As CountyEntity) x.Id).HasColumnName("ID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' In this non-Unicode varchar column, characters outside the collation's code page are
            ' not kept as typed. Names longer than 20 characters fail EF validation before
            ' reaching the database.
            [Property](Function(x As CountyEntity) x.Name).HasColumnName("Name").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            ' This is a fixed-length nchar(2) column, so SQL Server pads a one-character value
            ' with a trailing space and reads return two characters.
            [Property](Function(x As CountyEntity) x.State).HasColumnName("State").IsRequired.IsFixedLength.HasColumnType("nchar").HasMaxLength(2)
            ' Key has the same varchar(32) shape as CountyKey in the GIS request map, so any Key
            ' value stored here also fits that column.
            [Property](Function(x As CountyEntity) x.Key).HasColumnName("Key").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(32)
            [Property](Function(x As CountyEntity) x.DatabaseServer).HasColumnName("DatabaseServer").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
            [Property](Function(x As CountyEntity) x.DatabaseName).HasColumnName("DatabaseName").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
            [Property](Function(x As CountyEntity) x.ImagePath).HasColumnName("ImagePath").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(256)
            [Property](Function(x As CountyEntity) x.AllowBasicSearch).HasColumnName("AllowBasicSearch").IsRequired().HasColumnType("bit")
            ' No maximum length is configured for this column, nor for Terms or DisplayDates, so
            ' EF validation applies no length limit to their text.
            [Property](Function(x As CountyEntity) x.SearchNotice).HasColumnName("SearchNotice").IsOptional.IsUnicode(False).HasColumnType("varchar")
            [Property](Function(x As CountyEntity) x.Terms).HasColumnName("Terms").IsOptional().HasColumnType("nvarchar")
            [Property](Function(x As CountyEntity) x.DataAvailability).HasColumnName("DataAvailability").IsOptional().HasColumnType("nvarchar").HasMaxLength(1024)
            [Property](Function(x As CountyEntity) x.LastUpdated).HasColumnName("LastUpdated").IsOptional.HasColumnType("datetime")
            [Property](Function(x As CountyEntity) x.ValidatedThrough).HasColumnName("ValidatedThrough").IsOptional.HasColumnType("datetime")
            [Property](Function(x As CountyEntity) x.IndexedThrough).HasColumnName("IndexedThrough").IsOptional.HasColumnType("datetime")
            ' Active is the only bit flag in this map that allows NULL in the column.
            [Property](Function(x As CountyEntity) x.Active).HasColumnName("Active").IsOptional.HasColumnType("bit")
            [Property](Function(x As CountyEntity) x.DisplayDates).HasColumnName("DisplayDates").IsOptional.HasColumnType("nvarchar")
            [Property](Function(x As CountyEntity) x.MoreInfoUrl).HasColumnName("MoreInfoURL").IsOptional.HasColumnType("nvarchar").HasMaxLength(1024)
            [Property](Function(x As CountyEntity) x.PaymentReportedThrough).HasColumnName("PaymentReportedThrough").IsOptional.HasColumnType("datetime")
            [Property](Function(x As CountyEntity) x.WatermarkText).HasColumnName("WatermarkText").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
            [Property](Function(x As CountyEntity) x.ExactLegalSearch).HasColumnName("ExactLegalSearch").IsRequired.HasColumnType("bit")
            ' decimal(10, 2) keeps two digits after the point and eight before it, so the largest
            ' fee that can be stored is 99999999.99.
            [Property](Function(x As CountyEntity) x.MonthlyHostingFee).HasColumnName("MonthlyHostingFee").IsRequired.HasColumnType("decimal").HasPrecision(10, 2)
            [Property](Function(x As CountyEntity) x.AchTotalFees).HasColumnName("ACHTotalFees").IsRequired().HasColumnType("bit")
            ' GisUrl is required, so a county row cannot be saved while it is null, and it is
            ' limited to 255 non-Unicode characters.
            [Property](Function(x As CountyEntity) x.GisUrl).HasColumnName("GISUrl").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
            [Property](Function(x As CountyEntity) x.RestrictPrintResults).HasColumnName("RestrictPrintResults").IsRequired().HasColumnType("bit")
        End Sub
#End Region
    End Class
End Namespace
