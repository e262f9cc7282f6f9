' Entity Framework configuration that maps DepartmentInstrumentEntity to the DeptInstruments
' table. The key and department ID properties are stored under shorter column names.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
<ExcludeFromCodeCoverage>
Public Class DepartmentInstrumentEntityMap
    Inherits EntityTypeConfiguration(Of DepartmentInstrumentEntity)

    Public Sub New()

        ' Primary Key
        HasKey(Function(t) t.DepartmentInstrumentId)

        ' Table & Column Mappings
        ToTable("DeptInstruments")
        ' Column renames are made only in these strings; the entity keeps its own property names.
        Me.Property(Function(t) t.DepartmentInstrumentId).HasColumnName("DeptInstrumentID")
        Me.Property(Function(t) t.DepartmentId).HasColumnName("DeptID")
        Me.Property(Function(t) t.InstrumentID).HasColumnName("InstrumentID")
        Me.Property(Function(t) t.FeeStructureID).HasColumnName("FeeStructureID")

    End Sub
End Class
End Namespace
