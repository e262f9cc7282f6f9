Namespace DocuProCommon.POCO

    ''' <summary>
    ''' One page image of a document to print, with its extra and private flags.
    ''' </summary>
    Public Class PrintImageInfo

        Public Property DocumentId As Integer

        Public Property PageNumber As Integer

        Public Property ImagePath As String

        Public Property FileName As String

        Public Property IsExtra As Boolean

        Public Property IsPrivate As Boolean

    End Class

End Namespace
