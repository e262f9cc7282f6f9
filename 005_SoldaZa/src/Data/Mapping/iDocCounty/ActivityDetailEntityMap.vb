' Maps activity detail rows to the ActivityDetails table. Each row carries a required ActivityID
' and print type, an optional page number and up to 50 non-Unicode characters of details.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocCounty
Imports DocuProCommon.Enums


Namespace Data.Mapping.iDocCounty
    Public Class ActivityDetailEntityMap
        Inherits EntityTypeConfiguration(Of ActivityDetailEntity)

        Sub New()
            ' Table & Column Mappings
            Me.ToTable("ActivityDetails")

            ' Primary Key
            Me.HasKey(Function(x) x.ActivityDetailId)

            ' Properties
            Me.Property(Function(x) x.ActivityDetailId).HasColumnName("ActivityDetailID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' ActivityID is a plain required int; this map declares no relationship to the
            ' Activities table.
            Me.Property(Function(x) x.ActivityId).HasColumnName("ActivityID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.PageNumber).HasColumnName("PageNumber").IsOptional().HasColumnType("int")
            ' PrintType is required, so a row cannot be saved without it, while PageNumber above
            ' may be null.
            Me.Property(Function(x) x.PrintType).HasColumnName("PrintType").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.Details).HasColumnName("Details").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        End Sub

    End Class


End Namespace
