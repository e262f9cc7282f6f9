' Maps HistoricalIndexRecordSyncQueueEntity onto the HistoricalIndexRecordSyncQueue table. Each
' row refers to a listing and, optionally, an image, and carries three required foreign keys
' (TypeID, ActionID, ProcessID). Those keys are tied to the SyncItemType, SyncAction and
' SyncProcess navigation properties. DateTimeStamp is computed by the database, so it is read back
' after a save rather than written.
Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    Public Class HistoricalIndexRecordSyncQueueEntityMap
        Inherits EntityTypeConfiguration(Of HistoricalIndexRecordSyncQueueEntity)

        <ExcludeFromCodeCoverage>
        Public Sub New()

            ' Primary Key
            HasKey(Function(t) t.RecordSyncID)

            ' Table Mapping
            ToTable("HistoricalIndexRecordSyncQueue")

            ' Column Mapping 
            Me.Property(Function(t) t.RecordSyncID).HasColumnName("RecordSyncID").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity).HasColumnType("int")
            ' The listing ID is required, but the image ID below is optional, so a queue row can
            ' refer to a listing alone.
            Me.Property(Function(t) t.HistoricalIndexListingID).HasColumnName("HistoricalIndexListingID").IsRequired.HasColumnType("int")
            Me.Property(Function(t) t.HistoricalIndexImageID).HasColumnName("HistoricalIndexImageID").IsOptional.HasColumnType("int")
            Me.Property(Function(t) t.TypeID).HasColumnName("TypeID").IsRequired.HasColumnType("int")
            Me.Property(Function(t) t.ActionID).HasColumnName("ActionID").IsRequired.HasColumnType("int")
            Me.Property(Function(t) t.ProcessID).HasColumnName("ProcessID").IsRequired.HasColumnType("int")
            ' Because it is Computed, Entity Framework leaves this column out of INSERT and UPDATE
            ' statements and reloads its value afterwards. Values set in code are not saved.
            Me.Property(Function(t) t.DateTimeStamp).HasColumnName("DateTimeStamp").IsRequired.HasColumnType("datetime").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Computed)
            Me.Property(Function(t) t.LastCheckedDate).HasColumnName("LastCheckedDate").HasColumnType("datetime")
            ' ResponseMessage is required and varchar, but no maximum length is set here.
            Me.Property(Function(t) t.ResponseMessage).HasColumnName("ResponseMessage").IsRequired.IsUnicode(False).HasColumnType("varchar")

            ' Relationship
            HasRequired(Function(model As HistoricalIndexRecordSyncQueueEntity) model.SyncAction).WithMany().HasForeignKey(Function(model As HistoricalIndexRecordSyncQueueEntity) model.ActionID)

            ' WithMany() with no argument configures the link only from the queue side; the lookup
            ' entities get no collection back to queue rows. As with ActionID above, the foreign
            ' key is the scalar TypeID property.
            HasRequired(Function(model As HistoricalIndexRecordSyncQueueEntity) model.SyncItemType).WithMany().HasForeignKey(Function(model As HistoricalIndexRecordSyncQueueEntity) model.TypeID)

            ' Required relationships like these three have cascade delete enabled by Entity
            ' Framework convention unless it is turned off elsewhere.
            HasRequired(Function(model As HistoricalIndexRecordSyncQueueEntity) model.SyncProcess).WithMany().HasForeignKey(Function(model As HistoricalIndexRecordSyncQueueEntity) model.ProcessID)

        End Sub
    End Class

End Namespace
