' Maps IDocSyncNotificationEntity to the iDocSyncNotifications table, recording each
' notification's customer, type, count, message, times and outcome. The database produces both the
' key and StartDateTime, so their values are only meaningful after SaveChanges reads them back.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping.ApexProducts
Public Class IDocSyncNotificationEntityMap
  Inherits EntityTypeConfiguration(Of IDocSyncNotificationEntity)
  Public Sub New()
    Me.ToTable("iDocSyncNotifications")

    Me.HasKey(Function(x) x.Id)

    Me.Property(Function(x) x.Id) _
        .HasColumnName("ID") _
        .IsRequired() _
        .HasColumnType("bigint") _
        .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

    Me.Property(Function(x) x.CustomerId) _
        .HasColumnName("CustomerID") _
        .IsRequired() _
        .HasColumnType("int")

    Me.Property(Function(x) x.Type) _
        .HasColumnName("Type") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(10)

    Me.Property(Function(x) x.RecordCount) _
        .HasColumnName("RecordCount") _
        .IsRequired() _
        .HasColumnType("int")

    Me.Property(Function(x) x.Message) _
        .HasColumnName("Message") _
        .IsRequired() _
        .IsUnicode(False) _
        .HasColumnType("varchar") _
        .HasMaxLength(500)

    ' Computed means EF never writes StartDateTime on insert or update and reloads it after
    ' saving. The database must fill it, and any value set in code is ignored.
    Me.Property(Function(x) x.StartDateTime) _
        .HasColumnName("StartDateTime") _
        .IsRequired() _
        .HasColumnType("datetime") _
        .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Computed)

    ' Unlike StartDateTime, EndDateTime may be null.
    Me.Property(Function(x) x.EndDateTime) _
        .HasColumnName("EndDateTime") _
        .IsOptional() _
        .HasColumnType("datetime")

    Me.Property(Function(x) x.Success) _
        .HasColumnName("Success") _
        .IsRequired() _
        .HasColumnType("bit")

    ' There is no IsRequired or IsOptional call here, so nullability follows the property's own
    ' type.
    Me.Property(Function(x) x.RanFromScheduler) _
        .HasColumnName("RanFromScheduler") _
        .HasColumnType("bit")
  End Sub
End Class
End Namespace
