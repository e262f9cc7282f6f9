Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReceiptItemReturnToEntity to the ReceiptItemReturnTos table.
    ''' </summary>
    Public Class ReceiptItemReturnToEntityMap
        Inherits EntityTypeConfiguration(Of ReceiptItemReturnToEntity)

        ''' <summary>
        ''' Maps return-to addresses for receipt items; every column but the key accepts NULL, so a
        ''' partial address can be saved.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReceiptItemReturnTos")
            HasKey(Function(x) x.ReceiptItemReturnToID)

            Me.Property(Function(x) x.ReceiptItemReturnToID).HasColumnName("ReceiptItemReturnToID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' ReceiptItemID is a plain nullable int; this map configures no link and no unique
            ' rule, so several rows may point at the same receipt item.
            Me.Property(Function(x) x.ReceiptItemID).HasColumnName("ReceiptItemID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.Address1).HasColumnName("Address1").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.Address2).HasColumnName("Address2").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.City).HasColumnName("City").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' State holds at most 2 characters and Zip at most 10, enough for a ZIP+4 value such
            ' as 12345-6789.
            Me.Property(Function(x) x.State).HasColumnName("State").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
            Me.Property(Function(x) x.Zip).HasColumnName("Zip").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            ' Source and ReturnMethod are nvarchar(50), unlike the varchar address columns, so
            ' they keep Unicode text.
            Me.Property(Function(x) x.Source).HasColumnName("Source").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
            Me.Property(Function(x) x.ReturnMethod).HasColumnName("ReturnMethod").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
        End Sub

    End Class

End Namespace
