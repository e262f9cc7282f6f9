Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    ''' <summary>
    ''' Maps WidgetCatalogEntity onto the WidgetCatalog table; all mappings are set in the
    ''' constructor and take effect once an instance is added to the model builder's configurations.
    ''' </summary>
    Public Class WidgetCatalogEntityMap
        Inherits EntityTypeConfiguration(Of WidgetCatalogEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.None)>
        Public Sub New()
            ' Id is the primary key; because it is an identity column, inserts leave it out and
            ' read back the generated value.
            HasKey(Function(x) x.Id)

            ToTable("WidgetCatalog")
            ' The database assigns this bigint ID on insert. Name is required, non-Unicode and
            ' limited to 50 characters.
            Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired().HasColumnType("bigint").HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' With default validation, a null Name or one over 50 characters fails on SaveChanges.
            Me.Property(Function(x) x.Name).HasColumnName("Name").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
        End Sub
    End Class
End Namespace
