Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps ReportSubDefinitionEntity to the ReportSubDefinitions table.
    ''' </summary>
    Public Class ReportSubDefinitionEntityMap
        Inherits EntityTypeConfiguration(Of ReportSubDefinitionEntity)

        ''' <summary>
        ''' Maps report sub-definitions, which refer to a report definition through
        ''' ReportDefinitionID and carry their own name and layout text.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("ReportSubDefinitions")
            HasKey(Function(x) x.ReportSubDefinitionID)

            Me.Property(Function(x) x.ReportSubDefinitionID).HasColumnName("ReportSubDefinitionID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' ReportDefinitionID is a nullable int with no navigation or foreign key configured
            ' here, so EF does not load the parent definition through it.
            Me.Property(Function(x) x.ReportDefinitionID).HasColumnName("ReportDefinitionID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
            ' Like LayoutData in ReportDefinitions, this is varchar with no length set.
            Me.Property(Function(x) x.LayoutData).HasColumnName("LayoutData").IsOptional().IsUnicode(False).HasColumnType("varchar")
        End Sub

    End Class

End Namespace
