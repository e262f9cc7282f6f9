' Maps TownshipRangeSectionEntity onto the TRS table. It sets the key, short length caps on the
' parts of a township, range and section reference, and the abbreviated column names the table
' uses. Everything is done in the constructor through the inherited fluent API.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping

    ''' <summary>
    ''' Maps the relationship between the <see cref="TownshipRangeSectionEntity"/> model and the database representation of the same
    ''' </summary>
    Public Class TownshipRangeSectionEntityMap
        Inherits EntityTypeConfiguration(Of TownshipRangeSectionEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.TownshipRangeSectionID)

            ' Properties
            Me.Property(Function(t) t.Township).HasMaxLength(7)
            ' Direction fields hold one character and fraction fields two. For example, a Section
            ' of "36" fits its cap of 2, while "100" would fail validation on save.
            Me.Property(Function(t) t.TownshipDirection).HasMaxLength(1)
            Me.Property(Function(t) t.TownshipFraction).HasMaxLength(2)
            Me.Property(Function(t) t.Range).HasMaxLength(7)
            Me.Property(Function(t) t.RangeDirection).HasMaxLength(1)
            Me.Property(Function(t) t.RangeFraction).HasMaxLength(2)
            Me.Property(Function(t) t.Section).HasMaxLength(2)

            ' Table and Column Mappings
            Me.ToTable("TRS")
            ' Most column names here are shortened forms of the property names, so these calls are
            ' needed for queries to reach the right columns. SectionTemplateID has no length rule
            ' and only gets its column name.
            Me.Property(Function(t) t.TownshipRangeSectionID).HasColumnName("TRSID")
            Me.Property(Function(t) t.Township).HasColumnName("Township")
            Me.Property(Function(t) t.TownshipDirection).HasColumnName("TwpDir")
            Me.Property(Function(t) t.TownshipFraction).HasColumnName("TwpFrac")
            Me.Property(Function(t) t.Range).HasColumnName("Range")
            Me.Property(Function(t) t.RangeDirection).HasColumnName("RgeDir")
            Me.Property(Function(t) t.RangeFraction).HasColumnName("RgeFrac")
            Me.Property(Function(t) t.Section).HasColumnName("Section")
            Me.Property(Function(t) t.SectionTemplateID).HasColumnName("SectionTemplateID")
        End Sub

    End Class

End Namespace
