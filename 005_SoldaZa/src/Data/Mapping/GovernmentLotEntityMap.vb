' Maps government lot entities to the GovernmentLots table, with GovernmentLotID as the key and
' Lot limited to 20 characters.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
    Public Class GovernmentLotEntityMap
        Inherits EntityTypeConfiguration(Of GovernmentLotEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.GovernmentLotID)

            ' Properties
            Me.Property(Function(t) t.Lot).HasMaxLength(20)

            ' Table & Column Mappings
            Me.ToTable("GovernmentLots")
            ' Two of these columns are named differently from their properties. Without these two
            ' lines, Entity Framework would look for columns named GovernmentLotID and
            ' TownshipRangeSectionID instead of ID and TRSID.
            Me.Property(Function(t) t.GovernmentLotID).HasColumnName("ID")
            Me.Property(Function(t) t.TownshipRangeSectionID).HasColumnName("TRSID")
            Me.Property(Function(t) t.Lot).HasColumnName("Lot")
            Me.Property(Function(t) t.LegalCompare).HasColumnName("LegalCompare")
        End Sub
    End Class
End Namespace
