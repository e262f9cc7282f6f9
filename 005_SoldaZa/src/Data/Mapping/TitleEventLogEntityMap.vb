' Maps title event log entries onto the TitlesEventLog table for Entity Framework 6, keyed by
' EntryId. The table name is plural, unlike the entity name. Each entry carries two timestamps,
' EventDateTime and EntryDateTime, which map to columns of the same names.
Imports System.Diagnostics.CodeAnalysis
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

    Public Class TitleEventLogEntityMap
        Inherits EntityTypeConfiguration(Of TitleEventLogEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            Me.HasKey(Function(t) t.EntryId)

            ' Properties
            Me.Property(Function(t) t.Title).HasMaxLength(50)

            ' Details allows 255 characters. A 300-character entry therefore fails EF validation
            ' on save instead of being truncated.
            Me.Property(Function(t) t.Details).HasMaxLength(255)

            Me.Property(Function(t) t.Workstation).HasMaxLength(50)

            Me.Property(Function(t) t.ActionType).HasMaxLength(25)

            ' Table & Column Mappings
            Me.ToTable("TitlesEventLog")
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
