Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps FeeItemEntity to the FeeItems table.
    ''' </summary>
    Public Class FeeItemEntityMap
        Inherits EntityTypeConfiguration(Of FeeItemEntity)

        ''' <summary>
        ''' Builds the EF mapping for fee items when the model is created; each call pairs an entity
        ''' property with its column, its SQL type and whether NULL is allowed, so the names and
        ''' types here must match the live table.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("FeeItems")
            HasKey(Function(x) x.FeeItemId)

            ' Identity means the database assigns FeeItemID on insert, and EF copies the new value
            ' back onto the entity after SaveChanges, so any value set in code before the insert
            ' is not sent.
            Me.Property(Function(x) x.FeeItemId).HasColumnName("FeeItemID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.FeeStructureId).HasColumnName("FeeStructureID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.AccountId).HasColumnName("AccountID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Formula has no length set in this map, unlike Name and LabelCode, which stop at 50
            ' non-Unicode characters.
            Me.Property(Function(x) x.Formula).HasColumnName("Formula").IsOptional().IsUnicode(False).HasColumnType("varchar")
            ' Active and SeparateLineItem are NOT NULL bits, while MortgageRegReport accepts NULL.
            Me.Property(Function(x) x.Active).HasColumnName("Active").IsRequired().HasColumnType("bit")
            Me.Property(Function(x) x.LabelCode).HasColumnName("LabelCode").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.SeparateLineItem).HasColumnName("SeparateLineItem").IsRequired().HasColumnType("bit")
            Me.Property(Function(x) x.MortgageRegReport).HasColumnName("MortgageRegReport").IsOptional().HasColumnType("bit")
        End Sub

    End Class

End Namespace
