Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps PrintQueueItemEntity to the PrintQueueItems table.
    ''' </summary>
    Public Class PrintQueueItemEntityMap
        Inherits EntityTypeConfiguration(Of PrintQueueItemEntity)

        ''' <summary>
        ''' Maps print queue entries; apart from the identity key every column accepts NULL, so an
        ''' entry may be saved with only some of its fields set.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("PrintQueueItems")
            HasKey(Function(x) x.PrintQueueItemID)

            Me.Property(Function(x) x.PrintQueueItemID).HasColumnName("PrintQueueItemID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' PrintQueueID and DocumentID are plain nullable ints with no relationship configured
            ' in this map.
            Me.Property(Function(x) x.PrintQueueID).HasColumnName("PrintQueueID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.DocumentID).HasColumnName("DocumentID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar")
            ' Pages is varchar with no length set, stored apart from the numeric NumberOfPages;
            ' nothing in this map keeps the two in step.
            Me.Property(Function(x) x.Pages).HasColumnName("Pages").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.NumberOfPages).HasColumnName("NumberOfPages").IsOptional().HasColumnType("int")
            ' A money column has four decimal places, so an amount such as 12.3456 is stored
            ' exactly; HasPrecision(19, 4) matches that type.
            Me.Property(Function(x) x.Amount).HasColumnName("Amount").IsOptional().HasColumnType("money").HasPrecision(19, 4)
            Me.Property(Function(x) x.RequiresCertification).HasColumnName("RequiresCertification").IsOptional().HasColumnType("bit")
            Me.Property(Function(x) x.DateStamp).HasColumnName("DateStamp").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.Printed).HasColumnName("Printed").IsOptional().HasColumnType("bit")
        End Sub

    End Class

End Namespace
