' Tells Entity Framework how export profile entities map to the ExportProfiles table: ProfileID is
' the key, the text fields get length limits, and each property gets a column name. Entity
' Framework applies these rules when an instance of this configuration is added to a model
' builder.
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
    Public Class ExportProfileEntityMap
        Inherits EntityTypeConfiguration(Of ExportProfileEntity)

        <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
        Public Sub New()
            ' Primary Key
            Me.HasKey(Function(t) t.ProfileID)

            ' Properties
            Me.Property(Function(t) t.Name).HasMaxLength(50)
            ' The two filter lists allow 255 characters while the other text fields allow 50.
            ' Entity Framework's validation rejects longer values on save, and a generated schema
            ' sizes the columns to match.
            Me.Property(Function(t) t.DeptFilterList).HasMaxLength(255)
            Me.Property(Function(t) t.Workstation).HasMaxLength(50)
            Me.Property(Function(t) t.ClassFilterList).HasMaxLength(255)
            Me.Property(Function(t) t.Username).HasMaxLength(50)
            Me.Property(Function(t) t.Password).HasMaxLength(50)

            ' Table & Column Mappings
            Me.ToTable("ExportProfiles")
            ' Each column name here equals its property name, so these lines spell out the default
            ' mapping rather than change it.
            Me.Property(Function(t) t.ProfileID).HasColumnName("ProfileID")
            Me.Property(Function(t) t.Name).HasColumnName("Name")
            Me.Property(Function(t) t.LastExport).HasColumnName("LastExport")
            Me.Property(Function(t) t.DeptFilterList).HasColumnName("DeptFilterList")
            Me.Property(Function(t) t.ControlState).HasColumnName("ControlState")
            Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
            Me.Property(Function(t) t.ClassFilterList).HasColumnName("ClassFilterList")
            Me.Property(Function(t) t.Username).HasColumnName("Username")
            Me.Property(Function(t) t.Password).HasColumnName("Password")
        End Sub
    End Class

End Namespace
