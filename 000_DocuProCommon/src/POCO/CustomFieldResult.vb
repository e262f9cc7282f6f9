Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A custom field value of a document.
    ''' </summary>
    Public Class CustomFieldResult

        Public Property DocumentId As Integer

        Public Property FieldName As String

        Public Property FieldValue As String

    End Class

End Namespace
