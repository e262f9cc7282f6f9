Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReportDefinitionEntity to the ReportDefinitions table.
    ''' </summary>
    Public Class ReportDefinitionEntityMap
        Inherits EntityTypeConfiguration(Of ReportDefinitionEntity)

        ''' <summary>
        ''' Maps report definitions, each with a name, a description, layout text and a report type
        ''' number.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReportDefinitions")
            HasKey(Function(x) x.ReportDefinitionId)

            Me.Property(Function(x) x.ReportDefinitionId).HasColumnName("ReportDefinitionID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
            ' LayoutData is non-Unicode text with no length set in this map, unlike the
            ' 100-character Name and 255-character Description.
            Me.Property(Function(x) x.LayoutData).HasColumnName("LayoutData").IsOptional().IsUnicode(False).HasColumnType("varchar")
            ' ReportType is a nullable int; this map gives no meaning to its values.
            Me.Property(Function(x) x.ReportType).HasColumnName("ReportType").IsOptional().HasColumnType("int")
        End Sub

    End Class

End Namespace
