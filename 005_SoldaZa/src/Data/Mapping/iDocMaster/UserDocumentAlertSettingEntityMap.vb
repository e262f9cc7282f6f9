' Maps UserDocumentAlertSettingEntity onto the UserDocumentAlertSettings table: a bigint identity
' key plus the user and county the setting belongs to.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class UserDocumentAlertSettingEntityMap
        Inherits EntityTypeConfiguration(Of UserDocumentAlertSettingEntity)

        Public Sub New()
            ' Table & Column Mappings
            ToTable("UserDocumentAlertSettings")
            HasKey(Function(x) x.UserDocumentAlertSettingId)

            ' Column Mapping 
            Me.Property(Function(x) x.UserDocumentAlertSettingId).HasColumnName("UserDocumentAlertSettingId").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' UserId and CountyId have no IsRequired or IsOptional call, so whether they accept
            ' null follows the property types by convention.
            Me.Property(Function(x) x.UserId).HasColumnName("UserId").HasColumnType("int")
            Me.Property(Function(x) x.CountyId).HasColumnName("CountyId").HasColumnType("int")

        End Sub
    End Class

End Namespace
