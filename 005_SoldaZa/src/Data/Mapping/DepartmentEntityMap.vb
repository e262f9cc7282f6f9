' Maps DepartmentEntity to the Departments table with DepartmentId as the key. It caps the
' department name and document-numbering strings and maps every property to a column, many under
' shortened names such as DeptID, DeptName and DocNumberPrefix. No relationships are configured,
' so every property is a plain column of the Departments row.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class DepartmentEntityMap
        Inherits EntityTypeConfiguration(Of DepartmentEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.DepartmentId)

            ' Properties
            Me.Property(Function(t) t.DepartmentName).
                HasMaxLength(18)

            ' DocumentNumberPrefix may hold at most 8 characters.
            Me.Property(Function(t) t.DocumentNumberPrefix).
                HasMaxLength(8)

            ' DocumentNumberFormat and DocumentNumberMask (below) each allow 40 characters.
            Me.Property(Function(t) t.DocumentNumberFormat).
                HasMaxLength(40)

            Me.Property(Function(t) t.DocumentNumberMask).
                HasMaxLength(40)

            ' DepartmentCode is capped at 10 characters and is stored in DeptCode.
            Me.Property(Function(t) t.DepartmentCode).
                HasMaxLength(10)

            Me.Property(Function(t) t.OfficeName).
                HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("Departments")
            ' The columns use the Dept and Doc abbreviations while the properties spell the words
            ' out, so raw SQL against this table must use the names on the right.
            Me.Property(Function(t) t.DepartmentId).HasColumnName("DeptID")
            Me.Property(Function(t) t.DepartmentName).HasColumnName("DeptName")
            Me.Property(Function(t) t.UseAutoNumber).HasColumnName("UseAutoNumber")
            Me.Property(Function(t) t.DocumentNumberPrefix).HasColumnName("DocNumberPrefix")
            Me.Property(Function(t) t.DocumentNumberLength).HasColumnName("DocNumberLength")
            ' NextAvailableNumber is stored in the shortened column NextAvailNumber.
            Me.Property(Function(t) t.NextAvailableNumber).HasColumnName("NextAvailNumber")
            ' IsActive maps to Active, the same column name used by CustomerEntityMap.
            Me.Property(Function(t) t.IsActive).HasColumnName("Active")
            Me.Property(Function(t) t.ExportToNDRIN).HasColumnName("ExportToNDRIN")
            Me.Property(Function(t) t.DocumentNumberFormat).HasColumnName("DocNumberFormat")
            Me.Property(Function(t) t.DocumentNumberMask).HasColumnName("DocNumberMask")
            Me.Property(Function(t) t.DepartmentCode).HasColumnName("DeptCode")
            Me.Property(Function(t) t.OfficeName).HasColumnName("OfficeName")
            Me.Property(Function(t) t.ExportToiDoc).HasColumnName("ExportToiDoc")
            Me.Property(Function(t) t.UseAutoNumberDirectIndex).HasColumnName("UseAutoNumberDirectIndex")
            Me.Property(Function(t) t.ShowValidatedDate).HasColumnName("ShowValidatedDate")
            Me.Property(Function(t) t.ShowValidatedTodayOnSearch).HasColumnName("ShowValidatedTodayOnSearch")
            Me.Property(Function(t) t.ShowOtherValidatedDateOnSearch).HasColumnName("ShowOtherValidatedDateOnSearch")
            Me.Property(Function(t) t.DateValidatedOnSearch).HasColumnName("DateValidatedOnSearch")
            Me.Property(Function(t) t.PriaTranslationValue).HasColumnName("PriaTranslationValue")
            ' Only string properties receive length caps in this map, so numeric and flag columns
            ' such as this one take their store types from the entity's property types.
            Me.Property(Function(t) t.ResetNextAvailableDocumentNumberYearly).HasColumnName("ResetNextAvailableDocumentNumberYearly")

        End Sub

    End Class
End Namespace
