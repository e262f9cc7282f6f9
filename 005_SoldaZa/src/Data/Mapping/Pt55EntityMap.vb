Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps Pt55Entity to the PT55 table.
    ''' </summary>
    Public Class Pt55EntityMap
        Inherits EntityTypeConfiguration(Of Pt55Entity)

        ''' <summary>
        ''' Maps PT55 rows, each tied to a document through DocId and carrying a sequence number and
        ''' parcel text.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("PT55")
            HasKey(Function(x) x.Pt55Id)

            Me.Property(Function(x) x.Pt55Id).HasColumnName("PT55ID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.DocId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            ' SeqNumber is stored as text of up to 20 characters, not as a number, so it sorts as
            ' text ("10" before "9"); ParcelNo has no length set.
            Me.Property(Function(x) x.SeqNumber).HasColumnName("SeqNumber").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.ParcelNo).HasColumnName("ParcelNo").IsOptional().IsUnicode(False).HasColumnType("varchar")
        End Sub

    End Class

End Namespace
