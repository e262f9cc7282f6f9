Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A custom field of a custom field group.
    ''' </summary>
    Public Class CustomField

        Public Property CustomFieldId As Integer

        Public Property FieldGroupId As Integer?

        Public Property FieldName As String

        Public Property FieldType As String

        Public Property ListValues As String

        Public Property MaxLength As Integer?

        Public Property SortOrder As Integer?

    End Class

End Namespace
