' Maps title liens onto the TitleLiens table for Entity Framework 6, keyed by LienId. The
' constructor sets string length limits, then the table and column names. The key column is named
' plain ID, and DocumentId and TerminationDocumentId are stored as DocID and TermDocID.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class TitleLienEntityMap
        Inherits EntityTypeConfiguration(Of TitleLienEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.LienId)

            ' Properties
            Me.Property(Function(t) t.Number).HasMaxLength(40)

            ' Line1 through Line4 each allow 46 characters. A 47-character Line3 fails EF
            ' validation on save, because EF does not truncate values.
            Me.Property(Function(t) t.Line1).HasMaxLength(46)

            Me.Property(Function(t) t.Line2).HasMaxLength(46)

            Me.Property(Function(t) t.Line3).HasMaxLength(46)

            Me.Property(Function(t) t.Line4).HasMaxLength(46)

            Me.Property(Function(t) t.Notes).HasMaxLength(256)

            Me.Property(Function(t) t.LienHolder).HasMaxLength(70)

            ' Table & Column Mappings
            Me.ToTable("TitleLiens")
            ' LienId reads from and writes to the column named ID, so SQL written against the
            ' table uses ID where the code uses LienId.
            Me.Property(Function(t) t.LienId).HasColumnName("ID")
            Me.Property(Function(t) t.TitleId).HasColumnName("TitleID")
            Me.Property(Function(t) t.Number).HasColumnName("Number")
            Me.Property(Function(t) t.Line1).HasColumnName("Line1")
            Me.Property(Function(t) t.Line2).HasColumnName("Line2")
            Me.Property(Function(t) t.Line3).HasColumnName("Line3")
            Me.Property(Function(t) t.Line4).HasColumnName("Line4")
            Me.Property(Function(t) t.Released).HasColumnName("Released")
            Me.Property(Function(t) t.ReleaseDateTime).HasColumnName("ReleaseDateTime")
            Me.Property(Function(t) t.Notes).HasColumnName("Notes")
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.Amount).HasColumnName("Amount")
            Me.Property(Function(t) t.Pages).HasColumnName("Pages")
            Me.Property(Function(t) t.LienHolder).HasColumnName("LienHolder")
            Me.Property(Function(t) t.NumberOfTitles).HasColumnName("NumberOfTitles")
            Me.Property(Function(t) t.TerminationDocumentId).HasColumnName("TermDocID")
        End Sub

    End Class
End Namespace
