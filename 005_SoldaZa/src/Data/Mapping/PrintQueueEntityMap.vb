' Maps print queue entries to the PrintQueue table, with length limits on Workstation and
' ConfirmationName and explicit column names. It also declares the one-to-many link from a queue
' to its PrintQueueItems. That link is optional, so each item's PrintQueueID may be null and an
' item can exist outside any queue. Items have no navigation property leading back to their queue.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities

Namespace Data.Mapping

  Public Class PrintQueueEntityMap
    Inherits EntityTypeConfiguration(Of PrintQueueEntity)

    <Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Sub New()

      'Primary Key
      Me.HasKey(Function(t) t.PrintQueueID)

      'Properties
      Me.Property(Function(t) t.Workstation).HasMaxLength(50)
      ' Notes gets no limit, so if it is a string it maps to an unlimited-length column.
      Me.Property(Function(t) t.ConfirmationName).HasMaxLength(100)
      Me.ToTable("PrintQueue")

      'Table & Column Mappings
      Me.Property(Function(t) t.PrintQueueID).HasColumnName("PrintQueueID")
      Me.Property(Function(t) t.PrintQueueStatusID).HasColumnName("PrintQueueStatusID")
      Me.Property(Function(t) t.UserID).HasColumnName("UserID")
      Me.Property(Function(t) t.Workstation).HasColumnName("Workstation")
      Me.Property(Function(t) t.ConfirmationName).HasColumnName("ConfirmationName")
      Me.Property(Function(t) t.Notes).HasColumnName("Notes")
      Me.Property(Function(t) t.SubmittedDate).HasColumnName("SubmittedDate")
      Me.Property(Function(t) t.SubmittedByID).HasColumnName("SubmittedByID")
      Me.Property(Function(t) t.ReceiptID).HasColumnName("ReceiptID")
      Me.Property(Function(t) t.SelfCheckout).HasColumnName("SelfCheckout")

      'Relationships
      Me.HasMany(Function(model) model.PrintQueueItems).WithOptional().HasForeignKey(Function(reverse) reverse.PrintQueueID)

    End Sub

  End Class

End Namespace
