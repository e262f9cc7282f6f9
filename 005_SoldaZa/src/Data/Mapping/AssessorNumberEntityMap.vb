' Entity Framework fluent configuration that maps AssessorNumberEntity onto the AssessorNumbers
' table. The constructor sets the key, caps AssessorNumber1 at 30 characters, and gives each
' property an explicit column name.
Imports DocuProCommon
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping

    Public Class AssessorNumberEntityMap
        Inherits EntityTypeConfiguration(Of AssessorNumberEntity)
        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.AssessorId)

            ' Properties
            Me.Property(Function(t) t.AssessorNumber1).
                HasMaxLength(30)

            ' Table & Column Mappings
            Me.ToTable("AssessorNumbers")
            Me.Property(Function(t) t.AssessorId).HasColumnName("AssessorID")
            ' DocumentId is stored in DocID as a plain value column, because this map declares no
            ' relationship to a document entity.
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.AssessorNumber1).HasColumnName("AssessorNumber")
            Me.Property(Function(t) t.FromReceipt).HasColumnName("FromReceipt")
            ' HasColumnType("int") fixes the store type of Sort instead of leaving the provider to
            ' infer it from the property's CLR type.
            Me.Property(Function(t) t.Sort).HasColumnName("Sort").HasColumnType("int")

        End Sub

    End Class
End Namespace
