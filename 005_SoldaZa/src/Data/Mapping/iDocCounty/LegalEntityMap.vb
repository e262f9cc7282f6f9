' Maps LegalEntity to the Legals table, where several property names differ from their columns:
' DocumentId is stored in DocID, and Township, Range and Section in Twp, Rge and Sec. LegalID is
' an identity key and every other column is optional; all string columns except Notes are
' non-Unicode varchar with a fixed maximum length.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty

    Public Class LegalEntityMap
        Inherits EntityTypeConfiguration(Of LegalEntity)

        Public Sub New()
            Me.ToTable("Legals")
            Me.HasKey(Function(x) x.LegalId)

            'Table attributes
            Me.Property(Function(x) x.LegalId).HasColumnName("LegalID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocID is only a nullable int column here, and this map declares no relationship to a
            ' document table.
            Me.Property(Function(x) x.DocumentId).HasColumnName("DocID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.City).HasColumnName("City").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.Subdivision).HasColumnName("Subdivision").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(70)
            Me.Property(Function(x) x.Block).HasColumnName("Block").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(7)
            Me.Property(Function(x) x.Lot).HasColumnName("Lot").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
            ' Twp and Rge allow seven characters, fewer than the ten GovernmentLots allows for the
            ' same parts, so a value of eight to ten characters fits there but fails here.
            Me.Property(Function(x) x.Township).HasColumnName("Twp").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(7)
            Me.Property(Function(x) x.Range).HasColumnName("Rge").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(7)
            Me.Property(Function(x) x.Section).HasColumnName("Sec").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(2)
            Me.Property(Function(x) x.Legal).HasColumnName("Legal").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(1024)
            ' LegalCompare uses the same bigint type as the GovernmentLots column of the same
            ' name.
            Me.Property(Function(x) x.LegalCompare).HasColumnName("LegalCompare").IsOptional().HasColumnType("bigint")
            ' This map sets no length limit for Notes.
            Me.Property(Function(x) x.Notes).HasColumnName("Notes").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.Custom1).HasColumnName("Custom1").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Custom2).HasColumnName("Custom2").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Custom3).HasColumnName("Custom3").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Sort).HasColumnName("Sort").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.AbstractNumber).HasColumnName("AbstractNumber").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.SurveyName).HasColumnName("SurveyName").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(256)
        End Sub
    End Class
End Namespace
