' Maps security paper print records to the SecurityPaperPrints table. Each row has an identity
' key, a required ItemID, optional lookup ids and text fields, a void flag with its reason, and a
' print timestamp.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping
	Public Class SecurityPaperPrintEntityMap
		Inherits EntityTypeConfiguration(Of SecurityPaperPrintEntity)

		<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ClassIsPoco)>
		Public Sub New()

			ToTable("SecurityPaperPrints")

			HasKey(Function(x) x.Id)
			' The database generates ID on insert, and Entity Framework writes the new value back
			' after saving.
			[Property](Function(x) x.Id).HasColumnName("ID").IsRequired() _
				.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
			' ItemID is the only non-key column declared NOT NULL.
			[Property](Function(x) x.ItemId).HasColumnName("ItemID").IsRequired().HasColumnType("int")
			[Property](Function(x) x.TypeId).HasColumnName("TypeID").IsOptional().HasColumnType("int")
			[Property](Function(x) x.IssuedById).HasColumnName("IssuedByID").IsOptional().HasColumnType("int")
			[Property](Function(x) x.ReceiptId).HasColumnName("ReceiptID").IsOptional().HasColumnType("int")
			' Text columns are non-Unicode varchar with their own limits: 50 for Workstation,
			' SerialNumber and Relationship, 75 for IssuedTo and 150 for VoidReason.
			[Property](Function(x) x.Workstation).HasColumnName("Workstation").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
			[Property](Function(x) x.SerialNumber).HasColumnName("SerialNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
			[Property](Function(x) x.IssuedTo).HasColumnName("IssuedTo").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(75)
			[Property](Function(x) x.Relationship).HasColumnName("Relationship").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
			[Property](Function(x) x.Void).HasColumnName("Void").IsOptional().HasColumnType("bit")
			[Property](Function(x) x.VoidReason).HasColumnName("VoidReason").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
			' SQL Server datetime cannot hold dates before 1753, so the default Date value (year
			' 1) is out of range if it is written instead of NULL.
			[Property](Function(x) x.PrintDateTime).HasColumnName("PrintDateTime").IsOptional().HasColumnType("datetime")
		End Sub

	End Class

End Namespace
