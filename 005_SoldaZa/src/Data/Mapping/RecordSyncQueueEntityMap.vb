Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums

Namespace Data.Mapping

    ''' <summary>
    ''' Maps RecordSyncQueueEntity to the RecordSyncQueue table.
    ''' </summary>
    Public Class RecordSyncQueueEntityMap
        Inherits EntityTypeConfiguration(Of RecordSyncQueueEntity)

        ''' <summary>
        ''' Maps the record sync queue, where each row names a document, optionally an image, and
        ''' the type, action and process codes for one sync request, plus timestamps and a response
        ''' message.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
        Public Sub New()
            ToTable("RecordSyncQueue")
            HasKey(Function(x) x.RecordSyncID)

            Me.Property(Function(x) x.RecordSyncID).HasColumnName("RecordSyncID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
            ' DocumentID, TypeID, ActionID and ProcessID are NOT NULL ints; this map gives no
            ' meaning to their values.
            Me.Property(Function(x) x.DocumentID).HasColumnName("DocumentID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.ImageID).HasColumnName("ImageID").IsOptional().HasColumnType("int")
            ' DocumentNumber is a required nvarchar with no length set, so a null value cannot be
            ' saved.
            Me.Property(Function(x) x.DocumentNumber).HasColumnName("DocumentNumber").IsRequired().HasColumnType("nvarchar")
            Me.Property(Function(x) x.DepartmentName).HasColumnName("DepartmentName").IsOptional().HasColumnType("nvarchar")
            Me.Property(Function(x) x.TypeID).HasColumnName("TypeID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.ActionID).HasColumnName("ActionID").IsRequired().HasColumnType("int")
            Me.Property(Function(x) x.ProcessID).HasColumnName("ProcessID").IsRequired().HasColumnType("int")
            ' The table's default (GETDATE()) fills DateTimeStamp on insert.
            Me.Property(Function(x) x.DateTimeStamp).HasColumnName("DateTimeStamp").IsRequired().HasColumnType("datetime").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Computed)
            Me.Property(Function(x) x.LastCheckedDate).HasColumnName("LastCheckedDate").IsOptional().HasColumnType("datetime")
            ' ResponseMessage is NOT NULL, so a new row needs a string value here before it can be
            ' saved.
            Me.Property(Function(x) x.ResponseMessage).HasColumnName("ResponseMessage").IsRequired().IsUnicode(False).HasColumnType("varchar")
        End Sub

    End Class

End Namespace
