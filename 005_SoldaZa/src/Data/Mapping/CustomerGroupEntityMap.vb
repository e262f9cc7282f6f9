' Entity Framework configuration that maps CustomerGroupEntity to the CustomerGroups table as a
' link row keyed by the pair GroupID and CustomerID.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class CustomerGroupEntityMap
    Inherits EntityTypeConfiguration(Of CustomerGroupEntity)

    <ExcludeFromCodeCoverage>
    Public Sub New()

        ' Primary Key
        HasKey(Function(t) New With {t.GroupID, t.CustomerID})
        ' With DatabaseGeneratedOption.None the caller must set both key parts before insert, and
        ' saving a pair that already exists breaks the composite key.
        Me.Property(Function(t) t.GroupID).HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.None)
        Me.Property(Function(t) t.CustomerID).HasDatabaseGeneratedOption(Schema.DatabaseGeneratedOption.None)

        ' Table & Column Mappings
        ToTable("CustomerGroups")
        Me.Property(Function(t) t.GroupID).HasColumnName("GroupID")
        Me.Property(Function(t) t.CustomerID).HasColumnName("CustomerID")

    End Sub
End Class
End Namespace
