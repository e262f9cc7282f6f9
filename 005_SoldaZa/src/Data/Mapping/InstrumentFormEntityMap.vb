' Maps instrument form entities to the InstrumentForms table with a composite key made of
' InstrumentId and ReportDefinitionId. A row is identified by the pair, so the same instrument can
' appear once for each report definition.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class InstrumentFormEntityMap
        Inherits EntityTypeConfiguration(Of InstrumentFormEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) New With {t.InstrumentId, t.ReportDefinitionId})

            ' Table & Column Mappings
            Me.ToTable("InstrumentForms")
            ' The key properties map to columns whose names end in upper-case ID.
            Me.Property(Function(t) t.InstrumentId).HasColumnName("InstrumentID")
            Me.Property(Function(t) t.ReportDefinitionId).HasColumnName("ReportDefinitionID")
        End Sub
    End Class
End Namespace
