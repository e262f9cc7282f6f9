Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReceiptInputEntity to the ReceiptInputs table.
    ''' </summary>
    Public Class ReceiptInputEntityMap
        Inherits EntityTypeConfiguration(Of ReceiptInputEntity)

        ''' <summary>
        ''' Maps values entered for receipt items: each row pairs a receipt item ID and a fee input
        ''' ID with one value.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReceiptInputs")
            HasKey(Function(x) x.ReceiptInputID)

            Me.Property(Function(x) x.ReceiptInputID).HasColumnName("ReceiptInputID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.ReceiptItemID).HasColumnName("ReceiptItemID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.FeeInputID).HasColumnName("FeeInputID").IsOptional().HasColumnType("int")
            ' Value is a varchar column with no length set, so numbers or dates entered here are
            ' kept as strings and must be converted by the code that reads them.
            Me.Property(Function(x) x.Value).HasColumnName("Value").IsOptional().IsUnicode(False).HasColumnType("varchar")
        End Sub

    End Class

End Namespace
