' Maps the notification records of a sync run onto the iDocSyncNotifications table. It sets a
' bigint identity key, required type, count, message and success columns, and a start time that
' the database supplies.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Entities
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class IDocSyncNotificationEntityMap
    Inherits EntityTypeConfiguration(Of IDocSyncNotificationEntity)

    Public Sub New()
        Me.ToTable("iDocSyncNotifications")
        Me.HasKey(Function(x) x.Id)

        Me.Property(Function(x) x.Id).HasColumnName("ID").IsRequired.HasColumnType("bigint").
            HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        Me.Property(Function(x) x.CustomerId).HasColumnName("CustomerID").IsRequired.HasColumnType("int")
        Me.Property(Function(x) x.Type).HasColumnName("Type").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(10)
        Me.Property(Function(x) x.RecordCount).HasColumnName("RecordCount").IsRequired.HasColumnType("int")
        Me.Property(Function(x) x.Message).HasColumnName("Message").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(500)
        ' Computed makes EF leave StartDateTime out of both inserts and updates and reload it from
        ' the database after each save, so a value set in code is never written.
        Me.Property(Function(x) x.StartDateTime).HasColumnName("StartDateTime").IsRequired.HasColumnType("datetime").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Computed)
        ' EndDateTime is optional, so a row can be saved without it and filled in by a later
        ' update.
        Me.Property(Function(x) x.EndDateTime).HasColumnName("EndDateTime").IsOptional.HasColumnType("datetime")
        Me.Property(Function(x) x.Success).HasColumnName("Success").IsRequired.HasColumnType("bit")
        ' With no IsRequired or IsOptional call, whether this column accepts null follows the
        ' entity property's type.
        Me.Property(Function(x) x.RanFromScheduler).HasColumnName("RanFromScheduler").HasColumnType("bit")
    End Sub
End Class
End Namespace
