' Configures how Entity Framework stores title event log entries in the TitlesEventLog table,
' keyed on EntryId, with length limits on four text columns.
Imports System
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
Public Class TitlesEventLogEntityMap
    Inherits EntityTypeConfiguration(Of TitleEventLogEntity)
    <ExcludeFromCodeCoverage>
    Public Sub New()
        ' Primary Key
        Me.HasKey(Function(t) t.EntryId)

        ' Properties
        Me.Property(Function(t) t.Title).HasMaxLength(50)

        Me.Property(Function(t) t.Details).HasMaxLength(255)

        Me.Property(Function(t) t.Workstation).HasMaxLength(50)

        Me.Property(Function(t) t.ActionType).HasMaxLength(25)

        ' Table & Column Mappings
        Me.ToTable("TitlesEventLog")
        ' Only the key and the UserId and TitleId columns differ from their property names, by the
        ' "ID" casing. The other names are stated explicitly anyway.
        Me.Property(Function(t) t.EntryId).HasColumnName("EntryID")
        Me.Property(Function(t) t.Title).HasColumnName("Title")
        Me.Property(Function(t) t.UserId).HasColumnName("UserID")
        Me.Property(Function(t) t.EventDateTime).HasColumnName("EventDateTime")
        Me.Property(Function(t) t.Details).HasColumnName("Details")
        Me.Property(Function(t) t.TitleId).HasColumnName("TitleID")
        Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
        Me.Property(Function(t) t.EntryDateTime).HasColumnName("EntryDateTime")
        Me.Property(Function(t) t.ActionType).HasColumnName("ActionType")
    End Sub
End Class
End Namespace
