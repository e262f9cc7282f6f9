Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A custom field value of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentCustomFieldsField

        Public Property DocumentId As Integer

        Public Property FieldGroupId As Integer?

        Public Property FieldName As String

        Public Property FieldValue As String

        Public Property SortOrder As Integer?

    End Class

End Namespace
