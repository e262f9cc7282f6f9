Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps PrintQueueStatusEntity to the PrintQueueStatus table.
    ''' </summary>
    Public Class PrintQueueStatusEntityMap
        Inherits EntityTypeConfiguration(Of PrintQueueStatusEntity)

        ''' <summary>
        ''' Maps print queue statuses, a list whose IDs are set by code instead of by the database.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("PrintQueueStatus")
            HasKey(Function(x) x.PrintQueueStatusID)

            ' With DatabaseGeneratedOption.None EF inserts the ID the entity holds, so each new
            ' status needs its own ID set first; two rows with the same ID fail on the primary
            ' key.
            Me.Property(Function(x) x.PrintQueueStatusID).HasColumnName("PrintQueueStatusID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        End Sub

    End Class

End Namespace
