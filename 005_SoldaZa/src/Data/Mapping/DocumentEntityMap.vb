Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps DocumentEntity to the Documents table.
    ''' </summary>
    Public Class DocumentEntityMap
        Inherits EntityTypeConfiguration(Of DocumentEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("Documents")
            HasKey(Function(x) x.DocumentId)

            ' An identity key. AddDocumentEntityWithRelatedEntities treats 0 as not yet saved and
            ' reads the generated value back after its first SaveChanges.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' HasMaxLength gives the column sizes. DocumentNumberPadded holds 20 characters,
            ' against 50 for DocumentNumber.
            Me.Property(Function(x) x.DocumentNumber).HasColumnName("DocumentNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.DocumentNumberPadded).HasColumnName("DocumentNumberPadded").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            ' DeptID is nullable. _FilterDocuments tests DepartmentId.Value against a list in SQL,
            ' where a null never matches.
            Me.Property(Function(x) x.DepartmentId).HasColumnName("DeptID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.CustomerId).HasColumnName("CustomerID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.ReceiptId).HasColumnName("ReceiptID").IsOptional().HasColumnType("int")
            ' DateRecorded is nullable, which is why the count and chart queries test HasValue and
            ' why the date filter drops rows without one.
            Me.Property(Function(x) x.DateRecorded).HasColumnName("DateRecorded").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.DocumentDate).HasColumnName("DocumentDate").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.DateReturned).HasColumnName("DateReturned").IsOptional().HasColumnType("datetime")
            ' The API search counts a document as validated exactly when this column is set.
            Me.Property(Function(x) x.ValidatedDate).HasColumnName("ValidatedDate").IsOptional().HasColumnType("datetime")
            ' A nullable bit; the API and chart queries read null as not e-recorded.
            Me.Property(Function(x) x.IsERecorded).HasColumnName("IsERecorded").IsOptional().HasColumnType("bit")
            Me.Property(Function(x) x.Pages).HasColumnName("Pages").IsOptional().HasColumnType("int")
            ' Notes, InternalNotes and UCCDescription have no max length configured here.
            Me.Property(Function(x) x.Notes).HasColumnName("Notes").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.InternalNotes).HasColumnName("InternalNotes").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.UCCDescription).HasColumnName("UCCDescription").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.ReleasedBy).HasColumnName("ReleasedBy").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.ReceivedFrom).HasColumnName("ReceivedFrom").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.ReturnTo).HasColumnName("ReturnTo").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.ReturnAddressLine1).HasColumnName("ReturnAddressLine1").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.ReturnAddressLine2).HasColumnName("ReturnAddressLine2").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.ReturnCity).HasColumnName("ReturnCity").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.ReturnState).HasColumnName("ReturnState").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
            Me.Property(Function(x) x.ReturnZip).HasColumnName("ReturnZip").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            ' Source and ReturnMethod are nvarchar and keep Unicode text, while the other text
            ' columns here are varchar.
            Me.Property(Function(x) x.Source).HasColumnName("Source").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
            Me.Property(Function(x) x.ReturnMethod).HasColumnName("ReturnMethod").IsOptional().HasColumnType("nvarchar").HasMaxLength(50)
            ' Apart from the key, ReturnToSelectionName is the only required property in this map,
            ' so the column takes no null.
            Me.Property(Function(x) x.ReturnToSelectionName).HasColumnName("ReturnToSelectionName").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.FileNumber).HasColumnName("FileNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.PrintReturnLabel).HasColumnName("PrintReturnLabel").IsOptional().HasColumnType("bit")
            ' A plain int with no navigation configured. The chart query joins it to
            ' EVendorEntities by hand.
            Me.Property(Function(x) x.EVendorId).HasColumnName("eVendorID").IsOptional().HasColumnType("int")
            ' A nullable datetime; the API search falls back to DateRecorded when it is null.
            Me.Property(Function(x) x.CreateDateTime).HasColumnName("CreateDateTime").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.CreatorId).HasColumnName("CreatorID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.LastModifiedDateTime).HasColumnName("LastModifiedDateTime").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.LastModificationId).HasColumnName("LastModificationID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.ModifiedDate).HasColumnName("ModifiedDate").IsOptional().HasColumnType("datetime")

            ' The document's instruments, images, legals and parties point at it through DocID.
            Me.HasMany(Function(x) x.DocumentInstruments).WithOptional().HasForeignKey(Function(x) x.DocumentId)
            ' The foreign keys are mapped properties, so for a child added to one of these
            ' collections, Entity Framework fills in DocumentId from the document on save,
            ' including a newly generated id.
            Me.HasMany(Function(x) x.Images).WithOptional().HasForeignKey(Function(x) x.DocumentId)
            Me.HasMany(Function(x) x.Legals).WithOptional().HasForeignKey(Function(x) x.DocumentId)
            Me.HasMany(Function(x) x.Parties).WithOptional().HasForeignKey(Function(x) x.DocumentId)
        End Sub

    End Class

End Namespace
