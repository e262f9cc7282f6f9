' Maps BookTypeEntity onto the BookTypes table with Entity Framework's fluent API. It sets
' BookTypeId as the key, caps four string properties, maps every property to a named column and
' marks RowVersion as a concurrency token. No relationships are configured, so CurrentBookId is
' mapped only as a value column.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class BookTypeEntityMap
        Inherits EntityTypeConfiguration(Of BookTypeEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.BookTypeId)

            ' Properties
            Me.Property(Function(t) t.TypeName).
                HasMaxLength(30)

            ' AutoNumberFormat may hold at most 20 characters, and Entity Framework validation
            ' rejects a longer value on save.
            Me.Property(Function(t) t.AutoNumberFormat).
                HasMaxLength(20)

            Me.Property(Function(t) t.CurrentBookName).
                HasMaxLength(30)

            ' CurrentVolCertName has the tightest cap in this map, at 10 characters.
            Me.Property(Function(t) t.CurrentVolCertName).
                HasMaxLength(10)

            ' Table & Column Mappings
            Me.ToTable("BookTypes")
            Me.Property(Function(t) t.BookTypeId).HasColumnName("BookTypeID")
            Me.Property(Function(t) t.TypeName).HasColumnName("TypeName")
            Me.Property(Function(t) t.AutoNumberFormat).HasColumnName("AutoNumberFormat")
            Me.Property(Function(t) t.AutoNumberLength).HasColumnName("AutoNumberLength")
            Me.Property(Function(t) t.CurrentBookId).HasColumnName("CurrentBookID")
            Me.Property(Function(t) t.CurrentBookNumber).HasColumnName("CurrentBookNumber")
            Me.Property(Function(t) t.MaxPagesPerBook).HasColumnName("MaxPagesPerBook")
            ' The property NextAvailablePage is stored in the shortened column NextAvailPage, so a
            ' rename on either side must update this line.
            Me.Property(Function(t) t.NextAvailablePage).HasColumnName("NextAvailPage")
            Me.Property(Function(t) t.CurrentBookName).HasColumnName("CurrentBookName")
            Me.Property(Function(t) t.IncrementBy).HasColumnName("IncrementBy")
            Me.Property(Function(t) t.AutoBookEnabled).HasColumnName("AutoBookEnabled")
            Me.Property(Function(t) t.CurrentVolCertName).HasColumnName("CurrentVolCertName")
            Me.Property(Function(t) t.AllowOverage).HasColumnName("AllowOverage")
            Me.Property(Function(t) t.AutoRoll).HasColumnName("AutoRoll")
            Me.Property(Function(t) t.AllowSpanMultipleBooks).HasColumnName("AllowSpanMultipleBooks")
            ' IsRowVersion makes the column a store-generated concurrency token. Updates send its
            ' original value in the WHERE clause, so a row changed by someone else since it was
            ' loaded raises a concurrency exception instead of being silently overwritten.
            Me.Property(Function(t) t.RowVersion).HasColumnName("RowVersion").IsRowVersion

        End Sub

    End Class
End Namespace
