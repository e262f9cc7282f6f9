' Maps the widget entity onto the Widgets table, with a 64-bit identity key and length limits on
' its string columns.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WidgetEntityMap
        Inherits EntityTypeConfiguration(Of WidgetEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.None)>
        Public Sub New()
            HasKey(Function(x) x.Id)

            ToTable("Widgets")
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("bigint").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' Name is required and non-Unicode, so a 51-character value does not fit the
            ' varchar(50) column.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.ViewSecurityKeyId).HasColumnName("ViewSecurityKeyID").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            ' Neither IsRequired nor IsOptional is called here, so nullability follows the CLR
            ' type of the property.
            Me.Property(Function(x) x.InternalKey).HasColumnName("InternalKey").HasColumnType("int")
        End Sub
    End Class
End Namespace
