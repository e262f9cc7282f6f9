' Maps DocumentEntity onto the Documents table and declares its one-to-many links to the child
' tables. The column settings come first, followed by seven HasMany calls that each use a child's
' nullable DocumentId as the foreign key back to this table's key. Several properties are stored
' under shorter column names, so raw SQL must use the column names shown rather than the property
' names.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
  Public Class DocumentEntityMap
    Inherits EntityTypeConfiguration(Of DocumentEntity)

    Public Sub New()

      ' Primary Key
      ToTable("Documents")
      ' DocumentId is stored as DocID, the same column name that the shown child maps use for
      ' their foreign key.
      HasKey(Function(x) x.DocumentId)

      ' Properties
      Me.Property(Function(x) x.DocumentId).IsRequired() _
        .HasColumnName("DocID") _
        .HasColumnType("int") _
        .HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)

      ' This is a separate optional integer and not a key, and nothing in this map relates it to
      ' another table.
      Me.Property(Function(x) x.DocumentProDocumentId).IsOptional() _
      .HasColumnName("DocumentProDocumentId") _
      .HasColumnType("int")

      ' Document, book and page numbers are stored as text rather than integers, so values with
      ' letters or leading zeros keep their exact form. DocNumber allows up to 20 characters.
      Me.Property(Function(x) x.DocumentNumber).IsOptional() _
        .HasColumnName("DocNumber") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(20)

      Me.Property(Function(x) x.RecordDateTime).IsOptional() _
        .HasColumnName("RecordDateTime") _
        .HasColumnType("datetime")

      Me.Property(Function(x) x.DocumentDate).IsOptional() _
        .HasColumnName("DocumentDate") _
        .HasColumnType("datetime")

      Me.Property(Function(x) x.Instrument).IsOptional() _
        .HasColumnName("Instrument") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(50)

      Me.Property(Function(x) x.Book).IsOptional() _
      .HasColumnName("Book") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(50)

      Me.Property(Function(x) x.Page).IsOptional() _
        .HasColumnName("Page") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(50)

      Me.Property(Function(x) x.Pages).IsOptional() _
      .HasColumnName("Pages") _
      .HasColumnType("int")

      Me.Property(Function(x) x.BookType).IsOptional() _
        .HasColumnName("BookType") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(30)

      ' There is no HasMaxLength here, so Notes is the only text column in this map without a
      ' length limit.
      Me.Property(Function(x) x.Notes).IsOptional() _
        .HasColumnName("Notes") _
        .HasColumnType("varchar") _
        .IsUnicode(False)

      Me.Property(Function(x) x.ReturnName).IsOptional() _
      .HasColumnName("ReturnName") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(50)

      ' The return address columns use the short names ReturnAdd1 and ReturnAdd2. ReturnState
      ' holds two characters and ReturnZip holds ten, which is enough for a nine-digit ZIP code
      ' with its hyphen (5 + 1 + 4).
      Me.Property(Function(x) x.ReturnAddressLine1).IsOptional() _
      .HasColumnName("ReturnAdd1") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(50)

      Me.Property(Function(x) x.ReturnAddressLine2).IsOptional() _
      .HasColumnName("ReturnAdd2") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(50)

      Me.Property(Function(x) x.ReturnCity).IsOptional() _
      .HasColumnName("ReturnCity") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(50)

      Me.Property(Function(x) x.ReturnState).IsOptional() _
      .HasColumnName("ReturnState") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(2)

      Me.Property(Function(x) x.ReturnZip).IsOptional() _
      .HasColumnName("ReturnZip") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(10)

      Me.Property(Function(x) x.ReturnDate).IsOptional() _
        .HasColumnName("ReturnDate") _
        .HasColumnType("datetime")

      Me.Property(Function(x) x.ValidatedDate).IsOptional() _
        .HasColumnName("ValidatedDate") _
        .HasColumnType("datetime")

      Me.Property(Function(x) x.Department).IsOptional() _
        .HasColumnName("Department") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(30)

      Me.Property(Function(x) x.FileNumber).IsOptional() _
        .HasColumnName("FileNumber") _
        .HasColumnType("varchar") _
        .IsUnicode(False) _
        .HasMaxLength(20)

      ' The money columns have precision 19 and scale 4, which allows four digits after the point
      ' and up to fifteen before it, the same layout as SQL Server's money type.
      Me.Property(Function(x) x.Consideration).IsOptional() _
        .HasColumnName("Consideration") _
        .HasColumnType("money") _
        .HasPrecision(19, 4)

      Me.Property(Function(x) x.Description).IsOptional() _
      .HasColumnName("Description") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(40)

      Me.Property(Function(x) x.TotalFees).IsOptional() _
      .HasColumnName("TotalFees") _
      .HasColumnType("money") _
      .HasPrecision(19, 4)

      Me.Property(Function(x) x.ReleasedBy).IsOptional() _
      .HasColumnName("ReleasedBy") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(20)

      Me.Property(Function(x) x.MortgageAmount).IsOptional() _
      .HasColumnName("MortgageAmount") _
      .HasColumnType("money") _
      .HasPrecision(19, 4)

      ' Unlike the other dates, this column is date rather than datetime, so the time of day is
      ' dropped: 3:30 PM on a given day reads back as midnight of that day.
      Me.Property(Function(x) x.ExpirationDate).IsOptional() _
        .HasColumnName("ExpirationDate") _
        .HasColumnType("date")

      Me.Property(Function(x) x.VolCert).IsOptional() _
      .HasColumnName("VolCert") _
      .HasColumnType("varchar") _
      .IsUnicode(False) _
      .HasMaxLength(10)

      ' Each child gets a nullable DocumentId foreign key pointing here. WithOptional() with no
      ' argument gives the child no navigation property back to the document, so the link is set
      ' through this collection or through the foreign key.
      HasMany(Of DocumentClassEntity)(Function(model) model.DocumentClasses) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

      HasMany(Of CollateralEntity)(Function(model) model.Collaterals) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

      HasMany(Of AssessorNumberEntity)(Function(model) model.AssessorNumbers) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

      HasMany(Of CustomFieldEntity)(Function(model) model.CustomFields) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

      HasMany(Of LegalEntity)(Function(model) model.Legals) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

      HasMany(Of PartyEntity)(Function(model) model.Parties) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

      ' As with the links above, the foreign key is nullable, so a child can be saved without a
      ' document, and by EF6 convention deleting a document does not cascade to these rows.
      HasMany(Of RelatedDocumentEntity)(Function(model) model.RelatedDocuments) _
        .WithOptional().HasForeignKey(Of Integer?)(Function(reverse) reverse.DocumentId)

    End Sub

  End Class
End Namespace
