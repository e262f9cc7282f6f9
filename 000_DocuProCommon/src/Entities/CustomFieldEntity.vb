Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the CustomFields table.
    ''' </summary>
    Public Class CustomFieldEntity

        Public Property FieldId As Integer
        Public Property FieldName As String
        Public Property FieldType As String
        Public Property FieldGroupId As Integer?
        Public Property MaxLength As Integer?
        Public Property ListValues As String
        Public Property SortOrder As Integer?

    End Class

End Namespace
