' Maps DocumentAlertHistoryEntity onto the DocumentAlertHistory table. Each row records one alert
' sent for a user and county: the trigger condition, the alert time, the document number, the
' department and the email address. All of these are required.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class DocumentAlertHistoryEntityMap
        Inherits EntityTypeConfiguration(Of DocumentAlertHistoryEntity)

        Public Sub New()
            ' Table & Column Mappings
            ToTable("DocumentAlertHistory")
            HasKey(Function(x) x.DocumentAlertHistoryId)

            ' Column Mapping 
            Me.Property(Function(x) x.DocumentAlertHistoryId).HasColumnName("DocumentAlertHistoryId").IsRequired.HasColumnType("int").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' The column is named "UserId" while the county column below is "CountyID", so the
            ' case of each mapped name must match the table as written.
            Me.Property(Function(x) x.UserId).HasColumnName("UserId").IsRequired.HasColumnType("int")
            Me.Property(Function(x) x.CountyId).HasColumnName("CountyID").IsRequired.HasColumnType("int")
            ' TriggerCondition allows up to 1500 non-Unicode characters, far more than the other
            ' text columns.
            Me.Property(Function(x) x.TriggerCondition).HasColumnName("TriggerCondition").IsRequired.IsUnicode(False).HasColumnType("varchar").HasMaxLength(1500)
            Me.Property(Function(x) x.AlertDate).HasColumnName("AlertDate").IsRequired.HasColumnType("datetime")
            ' These three columns are declared varchar through HasColumnType alone, without
            ' IsUnicode(False) as used on TriggerCondition.
            Me.Property(Function(x) x.DocNumber).HasColumnName("DocNumber").IsRequired.HasColumnType("varchar").HasMaxLength(20)
            Me.Property(Function(x) x.Department).HasColumnName("Department").IsRequired.HasColumnType("varchar").HasMaxLength(30)
            ' Email is required and limited to 50 characters.
            Me.Property(Function(x) x.Email).HasColumnName("Email").IsRequired.HasColumnType("varchar").HasMaxLength(50)

        End Sub
    End Class
End Namespace
