' Maps each customer update attempt onto the CustomerUpdateLog table. It sets an identity RecordId
' key, the customer reference, the from and to versions, a bit result, and required details and
' timestamp columns, while the error message and UpdatedBy columns may be left empty.
Imports System.ComponentModel.DataAnnotations.Schema
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports System.Data.Entity.ModelConfiguration

Namespace Data.Mapping
Public Class CustomerUpdateLogEntityMap
    Inherits EntityTypeConfiguration(Of CustomerUpdateLogEntity)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.EntityMap)>
    Public Sub New()
        Me.ToTable("CustomerUpdateLog")
        Me.HasKey(Function(x) x.RecordId)

        Me.Property(Function(x) x.RecordId).HasColumnName("RecordId").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity)
        ' DatabaseGeneratedOption.None means EF sends the CustomerId set in code on insert, so the
        ' caller must supply it.
        Me.Property(Function(x) x.CustomerId).HasColumnName("CustomerID").IsRequired().HasColumnType("int").HasDatabaseGeneratedOption(DatabaseGeneratedOption.None)
        ' Fifteen characters fit a version such as 10.0.12345.6789 and nothing longer.
        Me.Property(Function(x) x.FromVersion).HasColumnName("FromVersion").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.ToVersion).HasColumnName("ToVersion").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(15)
        Me.Property(Function(x) x.UpdateResult).HasColumnName("UpdateResult").IsRequired().HasColumnType("bit")
        Me.Property(Function(x) x.Details).HasColumnName("Details").IsRequired().IsUnicode(False).HasColumnType("varchar").HasMaxLength(5000)
        Me.Property(Function(x) x.Timestamp).HasColumnName("Timestamp").IsRequired().HasColumnType("datetime")
        ' ErrorMessage has no HasMaxLength, so no length cap is configured here and EF checks none
        ' on save.
        Me.Property(Function(x) x.ErrorMessage).HasColumnName("ErrorMessage").IsUnicode(False).HasColumnType("varchar")
        Me.Property(Function(x) x.UpdatedBy).HasColumnName("UpdatedBy").IsUnicode(False).HasColumnType("varchar").HasMaxLength(50).IsOptional
    End Sub
End Class
End Namespace
