' Maps UserDocumentAlertSettingFieldEntity onto the UserDocumentAlertSettingFields table. Each row
' stores one field ID and value under a setting, which it refers to by the bigint setting ID.
Imports System.Data.Entity.ModelConfiguration
Imports DocuProCommon.Entities.iDocMaster

Namespace Data.Mapping.iDocMaster
    Public Class UserDocumentAlertSettingFieldEntityMap
        Inherits EntityTypeConfiguration(Of UserDocumentAlertSettingFieldEntity)

        Public Sub New()
            ' Table & Column Mappings
            ToTable("UserDocumentAlertSettingFields")
            HasKey(Function(x) x.UserDocumentAlertSettingFieldId)

            ' Column Mapping 
            Me.Property(Function(x) x.UserDocumentAlertSettingFieldId).HasColumnName("UserDocumentAlertSettingFieldId").IsRequired.HasColumnType("bigint").HasDatabaseGeneratedOption(ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
            ' Typed bigint to match the key of UserDocumentAlertSettings, but no relationship is
            ' configured here, so Entity Framework treats it as a plain column.
            Me.Property(Function(x) x.UserDocumentAlertSettingId).HasColumnName("UserDocumentAlertSettingId").HasColumnType("bigint")
            Me.Property(Function(x) x.DocumentAlertFieldId).HasColumnName("DocumentAlertFieldId").HasColumnType("int")
            ' The field value is stored as varchar text of at most 255 characters, whatever kind
            ' of field it belongs to.
            Me.Property(Function(x) x.DocumentAlertFieldValue).HasColumnName("DocumentAlertFieldValue").HasColumnType("varchar").HasMaxLength(255)

        End Sub
    End Class

End Namespace
