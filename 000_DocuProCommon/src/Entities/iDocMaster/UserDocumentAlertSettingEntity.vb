Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of UserDocumentAlertSettings in the iDoc master database; UserDocumentAlertSettingEntityMap maps it.
    ''' </summary>
    Public Class UserDocumentAlertSettingEntity
        Public Property UserDocumentAlertSettingId As Long
        Public Property UserId As Integer
        Public Property CountyId As Integer
    End Class

End Namespace
