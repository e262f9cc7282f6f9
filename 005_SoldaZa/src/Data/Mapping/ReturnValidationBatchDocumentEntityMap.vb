Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReturnValidationBatchDocumentEntity to the ReturnValidationBatchDocuments table.
    ''' </summary>
    Public Class ReturnValidationBatchDocumentEntityMap
        Inherits EntityTypeConfiguration(Of ReturnValidationBatchDocumentEntity)

        ''' <summary>
        ''' Declares each column's SQL type, length and nullability explicitly. The key columns are
        ''' not database-generated, so a new row must arrive with BatchId, DocumentId and Type
        ''' already set.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReturnValidationBatchDocuments")
            ' A document stands in a batch once per Type (Return or Validate).
            HasKey(Function(x) New With {x.BatchId, x.DocumentId, x.Type})

            ' BatchId is the foreign key of the HasMany set up in ReturnValidationBatchEntityMap,
            ' so EF fills it from the parent batch's generated identity when both are saved
            ' together.
            Me.Property(Function(x) x.BatchId).HasColumnName("BatchId").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocumentId").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
            ' EF validation rejects a Type value longer than 25 characters when saving.
            Me.Property(Function(x) x.Type).HasColumnName("Type").IsRequired().HasColumnType("nvarchar").HasMaxLength(25)
            ' Both original dates are nullable, so a row may carry either one, both or neither.
            Me.Property(Function(x) x.OriginalValidationDate).HasColumnName("OriginalValidationDate").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.OriginalReturnDate).HasColumnName("OriginalReturnDate").IsOptional().HasColumnType("datetime")
        End Sub

    End Class

End Namespace
