Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A column of the recording database a data-integration field maps to, with its SQL type and length.
    ''' </summary>
    Public Class DocumentProField

        Public Property TableName As String

        Public Property DocumentProFieldName As String

        Public Property Field As Integer

        Public Property PropertyFieldName As String

        Public Property DataType As String

        Public Property MaxLength As String

    End Class

End Namespace
