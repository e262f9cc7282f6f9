' Maps PartyEntity onto the Parties table, one row per party holding a name, type and sort order
' tied to a document ID.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class PartyEntityMap
        Inherits EntityTypeConfiguration(Of PartyEntity)
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.PartyId)

            ' Properties
            Me.Property(Function(t) t.PartyName).HasMaxLength(70)

            ' Table & Column Mappings
            Me.ToTable("Parties")
            Me.Property(Function(t) t.PartyId).HasColumnName("PartyID")
            ' DocumentId is stored in DocID. No relationship to a document entity is configured
            ' here, so it is a plain mapped column.
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.PartyName).HasColumnName("PartyName")
            Me.Property(Function(t) t.PartyType).HasColumnName("PartyType")
            Me.Property(Function(t) t.SortOrder).HasColumnName("SortOrder")


        End Sub
    End Class
End Namespace
