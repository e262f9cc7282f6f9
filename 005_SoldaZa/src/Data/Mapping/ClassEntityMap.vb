' Maps ClassEntity to the Classes table, with ClassId as the key, ClassName capped at 30
' characters and both properties given explicit column names.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class ClassEntityMap
        Inherits EntityTypeConfiguration(Of ClassEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.ClassId)

            ' Properties
            Me.Property(Function(t) t.ClassName).
                HasMaxLength(30)

            ' Table & Column Mappings
            Me.ToTable("Classes")
            ' The column name differs from the property only in the casing of ID, and mapping it
            ' explicitly keeps the generated SQL using the table's own spelling.
            Me.Property(Function(t) t.ClassId).HasColumnName("ClassID")
            Me.Property(Function(t) t.ClassName).HasColumnName("ClassName")

        End Sub

    End Class
End Namespace
