Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of UserDocumentAlertSettingFields in the iDoc master database; UserDocumentAlertSettingFieldEntityMap maps it.
    ''' </summary>
    Public Class UserDocumentAlertSettingFieldEntity
        Public Property UserDocumentAlertSettingFieldId As Long
        Public Property UserDocumentAlertSettingId As Long
        Public Property DocumentAlertFieldId As Integer
        Public Property DocumentAlertFieldValue As String
    End Class

End Namespace
