Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReceiptAdjustmentTypeEntity to the ReceiptAdjustmentTypes table.
    ''' </summary>
    Public Class ReceiptAdjustmentTypeEntityMap
        Inherits EntityTypeConfiguration(Of ReceiptAdjustmentTypeEntity)

        ''' <summary>
        ''' Maps receipt adjustment types: each type has a name and description, two required flags
        ''' and optional IDs for a payment type and a revenue account.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReceiptAdjustmentTypes")
            HasKey(Function(x) x.ReceiptAdjustmentTypeID)

            Me.Property(Function(x) x.ReceiptAdjustmentTypeID).HasColumnName("ReceiptAdjustmentTypeID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
            ' AffectsCash and IsNegative are NOT NULL bits, so every type must state both; this
            ' map only stores the flags and doesn't act on them.
            Me.Property(Function(x) x.AffectsCash).HasColumnName("AffectsCash").IsRequired().HasColumnType("bit")
            Me.Property(Function(x) x.IsNegative).HasColumnName("IsNegative").IsRequired().HasColumnType("bit")
            ' PaymentTypeID and RevenueAccountID are nullable ints with no relationship configured
            ' here.
            Me.Property(Function(x) x.PaymentTypeID).HasColumnName("PaymentTypeID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.RevenueAccountID).HasColumnName("RevenueAccountID").IsOptional().HasColumnType("int")
        End Sub

    End Class

End Namespace
