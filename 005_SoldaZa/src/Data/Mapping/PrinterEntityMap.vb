Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps PrinterEntity to the Printers table.
    ''' </summary>
    Public Class PrinterEntityMap
        Inherits EntityTypeConfiguration(Of PrinterEntity)

        ''' <summary>
        ''' Maps printers: an identity key, a printer name of up to 100 characters and a workstation
        ''' name of up to 50.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("Printers")
            HasKey(Function(x) x.PrinterId)

            Me.Property(Function(x) x.PrinterId).HasColumnName("PrinterID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            ' Both names accept NULL, and this map sets no unique rule, so the same printer and
            ' workstation pair can appear more than once.
            Me.Property(Function(x) x.Workstation).HasColumnName("Workstation").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        End Sub

    End Class

End Namespace
