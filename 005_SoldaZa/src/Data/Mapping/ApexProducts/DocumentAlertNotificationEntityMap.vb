' Maps DocumentAlertNotificationEntity onto the DocumentAlertEmailHistory table, whose name
' differs from the entity's. Each row holds a customer key, a count of e-mails sent, a start time,
' an optional end time, a success flag and an optional message. Every column is given an explicit
' SQL type.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.ApexProducts
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Data.Mapping.ApexProducts

    ''' <summary>
    ''' Entity Map for <see cref="DocumentAlertNotificationEntity"/>
    ''' </summary>
    Public Class DocumentAlertNotificationEntityMap
        Inherits EntityTypeConfiguration(Of DocumentAlertNotificationEntity)

        Public Sub New()

            ' Properties
            ToTable("DocumentAlertEmailHistory")
            ' DocumentAlertEmailHistoryID is an identity column, so the database assigns it on
            ' insert and Entity Framework reads the value back.
            HasKey(Function(x) x.DocumentAlertEmailHistoryID)

            ' Columns

            [Property](Function(x) x.DocumentAlertEmailHistoryID) _
                .HasColumnName("DocumentAlertEmailHistoryID") _
                .IsRequired _
                .HasColumnType("int") _
                .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)

            ' CustomerKey must be set, but no length limit is configured for it, so Entity
            ' Framework performs no length check on this varchar column.
            [Property](Function(x) x.CustomerKey) _
                .HasColumnName("CustomerKey") _
                .IsRequired _
                .HasColumnType("varchar")

            [Property](Function(x) x.NumberOfEmailsSent) _
              .HasColumnName("NumberOfEmailsSent") _
              .IsRequired _
              .HasColumnType("int")

            [Property](Function(x) x.StartTime) _
                .HasColumnName("StartTime") _
                .IsRequired _
                .HasColumnType("datetime")

            ' EndTime and Message are the only optional columns, so a row may be saved with either
            ' left null while every other column needs a value.
            [Property](Function(x) x.EndTime) _
               .HasColumnName("EndTime") _
               .IsOptional _
               .HasColumnType("datetime")

            ' Success maps to a required bit column, so the flag is always stored as true or
            ' false.
            [Property](Function(x) x.Success) _
              .HasColumnName("Success") _
              .IsRequired _
              .HasColumnType("bit")

            [Property](Function(x) x.Message) _
                .HasColumnName("Message") _
                .IsOptional _
                .HasColumnType("varchar")

        End Sub

    End Class

End Namespace
