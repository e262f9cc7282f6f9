' Maps CashDrawerEntity onto the CashDrawers table, keyed by CashDrawerID, with Name and
' Workstation capped at 50 characters.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class CashDrawerEntityMap
        Inherits EntityTypeConfiguration(Of CashDrawerEntity)
        ''' <summary>
        ''' Defines the properties and relationships for CashDrawerEntity entity.
        ''' </summary>
        <CodeAnalysis.ExcludeFromCodeCoverage>
 Public Sub New()
     ' Primary Key
     Me.HasKey(Function(t) t.CashDrawerID)

     ' Properties
     Me.Property(Function(t) t.Name).HasMaxLength(50)
     ' A Workstation value longer than 50 characters fails validation on save.
     Me.Property(Function(t) t.Workstation).HasMaxLength(50)

     ' Table & Column Mappings
     Me.ToTable("CashDrawers")
     Me.Property(Function(t) t.CashDrawerID).HasColumnName("CashDrawerID")
     Me.Property(Function(t) t.Name).HasColumnName("Name")
     Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
     ' Active is mapped by name only, with no required or default-value configuration here.
     Me.Property(Function(t) t.Active).HasColumnName("Active")
 End Sub
End Class
End Namespace
