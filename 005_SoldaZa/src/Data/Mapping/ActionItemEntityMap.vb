' Maps ActionItemEntity onto the ActionItems table, requiring a Title of at most 250 characters
' and giving each property a column name.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class ActionItemEntityMap
        Inherits EntityTypeConfiguration(Of ActionItemEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
        Public Sub New()
            'Primary Key
            HasKey(Of Integer)(Function(t) t.ActionItemId)

            'Properties
            [Property](Function(t) t.Title) _
            .IsRequired _
            .HasMaxLength(250)


            'Table & column mappings
            ToTable("ActionItems")
            ' Two property names differ from their columns: ActionItemId is stored in ID and
            ' SortOrder in Sort. Raw SQL and schema changes must use the column names.
            [Property](Of Integer)(Function(t) t.ActionItemId).HasColumnName("ID")
            [Property](Function(t) t.Title).HasColumnName("Title")
            [Property](Of Boolean)(Function(t) t.Active).HasColumnName("Active")
            [Property](Of Integer)(Function(t) t.SortOrder).HasColumnName("Sort")
            [Property](Of Integer)(Function(t) t.Type).HasColumnName("Type")
        End Sub
    End Class
End Namespace
