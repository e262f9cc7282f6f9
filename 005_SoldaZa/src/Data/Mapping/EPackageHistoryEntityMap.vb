' Maps EPackageHistoryEntity onto the ePackageHistory table for Entity Framework: ID is the key,
' Details and Workstation get length limits, and every property is pinned to a named column. The
' settings take effect once an instance is added to the model builder's configurations.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities
Imports System.Diagnostics.CodeAnalysis

Namespace Data.Mapping
Public Class EPackageHistoryEntityMap
    Inherits EntityTypeConfiguration(Of EPackageHistoryEntity)

    <ExcludeFromCodeCoverage()> _
    Public Sub New()

        ' Primary Key
        Me.HasKey(Function(t) t.ID)

        ' Properties
        ' Details may have up to 255 characters
        Me.Property(Function(t) t.Details).HasMaxLength(255)

        ' Workstation may have up to 50 characters
        Me.Property(Function(t) t.Workstation).HasMaxLength(50)

        ' Table & Column Mappings
        Me.ToTable("ePackageHistory")
        ' Explicit column names keep the database columns fixed even if an entity property is
        ' renamed.
        Me.Property(Function(t) t.ID).HasColumnName("ID")
        Me.Property(Function(t) t.ePackageID).HasColumnName("ePackageID")
        Me.Property(Function(t) t.StatusID).HasColumnName("StatusID")
        Me.Property(Function(t) t.DateTime).HasColumnName("DateTime")
        Me.Property(Function(t) t.UserID).HasColumnName("UserID")
        Me.Property(Function(t) t.Title).HasColumnName("Title")
        Me.Property(Function(t) t.Details).HasColumnName("Details")
        Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
    End Sub
End Class
End Namespace
