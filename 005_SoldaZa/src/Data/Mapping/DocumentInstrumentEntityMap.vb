Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps DocumentInstrumentEntity to the DocInstruments table.
    ''' </summary>
    Public Class DocumentInstrumentEntityMap
        Inherits EntityTypeConfiguration(Of DocumentInstrumentEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("DocInstruments")
            HasKey(Function(x) x.DocumentInstrumentId)

            ' An identity key. The save code uses 0 to tell a new instrument from one that is
            ' already stored.
            Me.Property(Function(x) x.DocumentInstrumentId).HasColumnName("DocInstrumentID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.InstrumentId).HasColumnName("InstrumentID").IsOptional().HasColumnType("int")
            ' A required bit. The search, grid, extract and export queries all reach the
            ' instrument data through rows where it is set.
            Me.Property(Function(x) x.IsPrimary).HasColumnName("IsPrimary").IsRequired().HasColumnType("bit")
            ' Book, Page and VolCert are text, so the integration lookup compares them as strings:
            ' "040" does not match "40".
            Me.Property(Function(x) x.Book).HasColumnName("Book").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
            Me.Property(Function(x) x.Page).HasColumnName("Page").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            Me.Property(Function(x) x.VolCert).HasColumnName("VolCert").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)

            ' An optional link to InstrumentEntity by InstrumentID, with no collection back. When
            ' InstrumentID is null, queries reading InstrumentEntity.Name get null.
            Me.HasOptional(Function(x) x.InstrumentEntity).WithMany().HasForeignKey(Function(x) x.InstrumentId)
        End Sub

    End Class

End Namespace
