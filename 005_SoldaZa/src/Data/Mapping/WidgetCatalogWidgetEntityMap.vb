' Configures the catalog-to-widget join entity for Entity Framework, mapping it to
' WidgetCatalogWidgets with a two-column key.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes

Namespace Data.Mapping
    Public Class WidgetCatalogWidgetEntityMap
        Inherits EntityTypeConfiguration(Of WidgetCatalogWidgetEntity)
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.None)>
        Public Sub New()
            ' The order of the anonymous type's members sets the key order, so Find takes
            ' CatalogID first and WidgetID second.
            HasKey(Function(t) New With {.CatalogID = t.CatalogID, .WidgetID = t.WidgetID})
            ToTable("WidgetCatalogWidgets")
            Me.Property(Function(t) t.CatalogID).HasColumnName("CatalogID")
            Me.Property(Function(t) t.WidgetID).HasColumnName("WidgetID")
        End Sub
    End Class
End Namespace
