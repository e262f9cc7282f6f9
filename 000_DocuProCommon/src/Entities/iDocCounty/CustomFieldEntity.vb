Namespace DocuProCommon.Entities.iDocCounty

    ''' <summary>
    ''' A row of CustomFields in the iDoc county database; CustomFieldEntityMap maps it.
    ''' </summary>
    Public Class CustomFieldEntity
        Public Property CustomFieldId As Integer
        Public Property DocumentId As Integer?
        Public Property FieldName As String
        Public Property FieldValue As String
    End Class

End Namespace
