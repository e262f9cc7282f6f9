Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps EventLogEntity to the EventLog table.
    ''' </summary>
    Public Class EventLogEntityMap
        Inherits EntityTypeConfiguration(Of EventLogEntity)

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("EventLog")
            HasKey(Function(x) x.EntryId)

            ' An identity key, assigned by the database on insert.
            Me.Property(Function(x) x.EntryId).HasColumnName("EntryID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' ItemType and ItemID are plain ints with no relationship configured. The document
            ' save fills ItemId with the document's id only after the document itself is saved.
            Me.Property(Function(x) x.ItemType).HasColumnName("ItemType").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.ItemId).HasColumnName("ItemID").IsOptional().HasColumnType("int")
            ' Title holds at most 255 characters; Details has no configured length.
            Me.Property(Function(x) x.Title).HasColumnName("Title").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(255)
            Me.Property(Function(x) x.Details).HasColumnName("Details").IsOptional().IsUnicode(False).HasColumnType("varchar")
            ' Three separate nullable datetime columns, with no database default configured in
            ' this map.
            Me.Property(Function(x) x.EventDateTime).HasColumnName("EventDateTime").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.EntryDateTime).HasColumnName("EntryDateTime").IsOptional().HasColumnType("datetime")
            Me.Property(Function(x) x.DueDateTime).HasColumnName("DueDateTime").IsOptional().HasColumnType("datetime")
            ' UserID and WorkflowTaskID are plain ints with no navigation configured, so nothing
            ' here loads the user or task they refer to.
            Me.Property(Function(x) x.UserId).HasColumnName("UserID").IsOptional().HasColumnType("int")
            Me.Property(Function(x) x.Workstation).HasColumnName("Workstation").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.WorkflowTaskId).HasColumnName("WorkflowTaskID").IsOptional().HasColumnType("int")
        End Sub

    End Class

End Namespace
