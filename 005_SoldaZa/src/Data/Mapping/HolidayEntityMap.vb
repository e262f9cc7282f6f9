' Maps HolidayEntity to the Holidays table, keyed by an identity HolidayID. Month, Day, Week and
' DayOfWeek are all nullable int columns. This map sets no range on them, so a value such as a
' Month of 13 is not rejected here.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping
    Public Class HolidayEntityMap
        Inherits EntityTypeConfiguration(Of HolidayEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Property)>
        Public Sub New()

            ' Table
            Me.ToTable("Holidays")

            ' Primary Key
            Me.HasKey(Function(x) x.HolidayId)

            ' Columns
            Me.Property(Function(x) x.HolidayId).HasColumnName("HolidayID").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' Name is capped at 30 non-Unicode characters. A longer value fails EF validation when
            ' saving.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional.IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
            Me.Property(Function(x) x.Month).HasColumnName("Month").IsOptional.HasColumnType("int")
            Me.Property(Function(x) x.Day).HasColumnName("Day").IsOptional.HasColumnType("int")
            Me.Property(Function(x) x.Week).HasColumnName("Week").IsOptional.HasColumnType("int")
            ' DayOfWeek is stored as a plain int, with no enum conversion configured in this map.
            Me.Property(Function(x) x.DayOfWeek).HasColumnName("DayOfWeek").IsOptional.HasColumnType("int")

        End Sub

    End Class

End Namespace
