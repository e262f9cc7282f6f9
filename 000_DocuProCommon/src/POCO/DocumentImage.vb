Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One page image of a document with its file path.
    ''' </summary>
    Public Class DocumentImage

        Public Property DocumentId As Integer?
        Public Property DocumentNumber As String
        Public Property ImagePath As String
        Public Property IsPrivate As Boolean
        Public Property LastModifiedDate As Date?
        Public Property PageNumber As Integer

    End Class

End Namespace
