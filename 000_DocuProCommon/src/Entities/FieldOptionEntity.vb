Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the FieldOptions table.
    ''' </summary>
    Public Class FieldOptionEntity

        Public Property FieldID As Integer
        Public Property FormID As Integer
        Public Property FieldName As String
        Public Property TabStop As Boolean?
        Public Property SortOrder As Integer?

    End Class

End Namespace
