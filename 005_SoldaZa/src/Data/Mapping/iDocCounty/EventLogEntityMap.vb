' Maps EventLogEntity onto the EventLog table with Entity Framework's fluent API; every rule is
' set in the constructor and applies once the map is registered with the model. EventId is a
' database-generated identity key, so EF leaves it out of inserts and reads the new value back
' after saving.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities.iDocCounty

Namespace Data.Mapping.iDocCounty
    Public Class EventLogEntityMap
        Inherits EntityTypeConfiguration(Of EventLogEntity)

        Public Sub New()
            Me.ToTable("EventLog")
            Me.HasKey(Function(x) x.EventId)

            'Table attributes
            Me.Property(Function(x) x.EventId).HasColumnName("EventId").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            Me.Property(Function(x) x.EventDate).HasColumnName("EventDate").IsOptional().HasColumnType("datetime")
            ' The time of an event is kept as text of up to 50 characters, next to the separate
            ' datetime EventDate column.
            Me.Property(Function(x) x.EventTime).HasColumnName("EventTime").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(50)
            Me.Property(Function(x) x.Type).HasColumnName("Type").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(150)
            Me.Property(Function(x) x.Description).HasColumnName("Description").IsOptional().IsUnicode(False).HasColumnType("text").HasMaxLength(Integer.MaxValue)
            Me.Property(Function(x) x.Message).HasColumnName("Message").IsOptional().IsUnicode(False).HasColumnType("varchar")
            Me.Property(Function(x) x.EventUser).HasColumnName("EventUser").IsOptional().IsUnicode(False).HasColumnType("varchar").HasMaxLength(100)
        End Sub
    End Class
End Namespace
