' Maps OptionEntity to the Options table: an identity OptionID plus OptionKey and OptionValue text
' columns.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty


Namespace Data.Mapping.iDocCounty
    Public Class OptionEntityMap
        Inherits EntityTypeConfiguration(Of OptionEntity)

        Public Sub New()
            Me.ToTable("Options")
            Me.HasKey(Function(x) x.OptionId)

            'Table attributes
            Me.Property(Function(x) x.OptionId).HasColumnName("OptionID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' OptionKey is optional and this map declares no unique index on it, so the model does
            ' not stop the same key from being stored on more than one row.
            Me.Property(Function(x) x.OptionKey).HasColumnName("OptionKey").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(30)
            Me.Property(Function(x) x.OptionValue).HasColumnName("OptionValue").IsOptional().IsUnicode(False).HasColumnType("varchar")

        End Sub


    End Class
End Namespace
