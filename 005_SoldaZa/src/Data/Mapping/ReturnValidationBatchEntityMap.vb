Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReturnValidationBatchEntity to the ReturnValidationBatches table.
    ''' </summary>
    Public Class ReturnValidationBatchEntityMap
        Inherits EntityTypeConfiguration(Of ReturnValidationBatchEntity)

        ''' <summary>
        ''' Maps a batch header: an identity key, the two new dates, the user and time of the batch,
        ''' and the search criteria it was built from, every criterion a required text column.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReturnValidationBatches")
            HasKey(Function(x) x.BatchId)

            ' The database assigns BatchId on insert, and EF reads it back before inserting the
            ' batch's document rows that point to it.
            Me.Property(Function(x) x.BatchId).HasColumnName("BatchId").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' The new dates are nullable, so a batch may set only one of them.
            Me.Property(Function(x) x.NewValidationDate).HasColumnName("NewValidationDate").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.NewReturnDate).HasColumnName("NewReturnDate").IsOptional().HasColumnType("datetime")
            ' A username longer than 20 characters fails EF validation on save.
            Me.Property(Function(x) x.Username).HasColumnName("Username").IsRequired().HasColumnType("nvarchar").HasMaxLength(20)
            Me.Property(Function(x) x.CriteriaBeginDocumentNumber).HasColumnName("CriteriaBeginDocumentNumber").IsRequired().HasColumnType("nvarchar").HasMaxLength(20)
            Me.Property(Function(x) x.CriteriaEndDocumentNumber).HasColumnName("CriteriaEndDocumentNumber").IsRequired().HasColumnType("nvarchar").HasMaxLength(20)
            ' The record date-time bounds are kept as nvarchar(50) text, not datetime, so SQL
            ' compares and sorts them as strings rather than as dates.
            Me.Property(Function(x) x.CriteriaBeginRecordDateTime).HasColumnName("CriteriaBeginRecordDateTime").IsRequired().HasColumnType("nvarchar").HasMaxLength(50)
            Me.Property(Function(x) x.CriteriaEndRecordDateTime).HasColumnName("CriteriaEndRecordDateTime").IsRequired().HasColumnType("nvarchar").HasMaxLength(50)
            Me.Property(Function(x) x.CriteriaDepartment).HasColumnName("CriteriaDepartment").IsRequired().HasColumnType("nvarchar").HasMaxLength(18)
            ' Book, pages and VolCert are varchar with IsUnicode(False), unlike the nvarchar
            ' criteria above, so characters outside the database's code page may not survive.
            Me.Property(Function(x) x.CriteriaBook).HasColumnName("CriteriaBook").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
            Me.Property(Function(x) x.CriteriaStartPage).HasColumnName("CriteriaStartPage").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.CriteriaEndPage).HasColumnName("CriteriaEndPage").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.CriteriaVolCert).HasColumnName("CriteriaVolCert").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            ' A required datetime, not a rowversion, so it plays no part in concurrency checks.
            Me.Property(Function(x) x.Timestamp).HasColumnName("Timestamp").IsRequired().HasColumnType("datetime")

            ' One batch owns many document rows through their BatchId, and each row must name an
            ' existing batch. WithRequired has no argument, so the child has no navigation back,
            ' and EF's default conventions cascade a batch delete to its rows.
            Me.HasMany(Function(x) x.BatchDocuments).WithRequired().HasForeignKey(Function(x) x.BatchId)
        End Sub

    End Class

End Namespace
