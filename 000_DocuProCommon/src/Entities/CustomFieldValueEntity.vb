Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the CustomFieldValues table.
    ''' </summary>
    Public Class CustomFieldValueEntity

        Public Property FieldValueId As Integer
        Public Property FieldValue As String
        Public Property FieldId As Integer?
        Public Property DocumentId As Integer?

    End Class

End Namespace
