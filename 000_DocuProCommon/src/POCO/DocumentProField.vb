Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A column of the recording database a data-integration field maps to, with its SQL type and length.
    ''' The names are fields, so EF reads only DataType and MaxLength from the column look-up (UtilitiesDal.LoadDocumentProField).
    ''' </summary>
    Public Class DocumentProField

        Public TableName As String

        Public DocumentProFieldName As String

        Public Field As Integer

        Public PropertyFieldName As String

        Public Property DataType As String

        Public Property MaxLength As String

    End Class

End Namespace
