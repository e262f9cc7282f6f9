Imports DocuProCommon.Entities.iDocMaster

Namespace DocuProCommon.POCO.iDocMaster

    ''' <summary>
    ''' A user's document-alert setting with its fields.
    ''' </summary>
    Public Class DocumentAlert

        Public Property AlertSetting As UserDocumentAlertSettingEntity

        Public Property AlertSettingFields As List(Of UserDocumentAlertSettingFieldEntity)

    End Class

End Namespace
