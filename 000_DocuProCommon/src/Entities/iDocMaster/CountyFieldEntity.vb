Namespace DocuProCommon.Entities.iDocMaster

    ''' <summary>
    ''' A row of CountyFields in the iDoc master database; CountyFieldEntityMap maps it.
    ''' </summary>
    Public Class CountyFieldEntity
        Public Property Id As Integer
        Public Property FieldId As Integer?
        Public Property CountyId As Integer?
        Public Property DisplayName As String
        Public Property Visible As Boolean?
    End Class

End Namespace
