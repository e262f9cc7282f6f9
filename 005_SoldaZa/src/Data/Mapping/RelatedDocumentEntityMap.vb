' Maps links between documents onto the RelatedDocs table for Entity Framework 6. Rows are keyed
' by PrimaryId rather than by either document id. The constructor sets string limits first, then
' the table and column names, storing RelatedDocumentId and DocumentId as RelatedDocID and DocID.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class RelatedDocumentEntityMap
        Inherits EntityTypeConfiguration(Of RelatedDocumentEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.PrimaryId)

            ' Properties
            Me.Property(Function(t) t.RelatedDocumentNumber).HasMaxLength(20)

            ' RelatedBook allows 30 characters, while RelatedPage and RelatedVolCert allow 10. A
            ' 12-character page value therefore fails EF validation on save.
            Me.Property(Function(t) t.RelatedBook).HasMaxLength(30)

            Me.Property(Function(t) t.RelatedPage).HasMaxLength(10)

            Me.Property(Function(t) t.RelatedVolCert).HasMaxLength(10)

            ' Comments is the only property here marked required and non-Unicode. A null Comments
            ' fails EF validation on save, and EF treats the column as varchar(100) rather than
            ' nvarchar.
            Me.Property(Function(t) t.Comments).
                HasMaxLength(100).IsUnicode(False).IsRequired()

            ' Table & Column Mappings
            Me.ToTable("RelatedDocs")
            Me.Property(Function(t) t.PrimaryId).HasColumnName("PrimaryID")
            Me.Property(Function(t) t.RelatedDocumentId).HasColumnName("RelatedDocID")
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.RelationId).HasColumnName("RelationID")
            Me.Property(Function(t) t.RelatedDocumentNumber).HasColumnName("RelatedDocNumber")
            Me.Property(Function(t) t.RelatedBook).HasColumnName("RelatedBook")
            Me.Property(Function(t) t.RelatedPage).HasColumnName("RelatedPage")
            Me.Property(Function(t) t.PartialRelease).HasColumnName("PartialRelease")
            Me.Property(Function(t) t.FullRelease).HasColumnName("FullRelease")
            Me.Property(Function(t) t.Released).HasColumnName("Released")
            Me.Property(Function(t) t.SortOrder).HasColumnName("SortOrder")
            Me.Property(Function(t) t.RelatedVolCert).HasColumnName("RelatedVolCert")
            Me.Property(Function(t) t.Comments).HasColumnName("Comments")
        End Sub

    End Class
End Namespace
