Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Which documents' images to list, and where they are stored.
    ''' </summary>
    Public Class GetDocumentImagesCriteria

        Public Property DocumentIds As New List(Of Integer)
        Public Property ResourcePath As String
        Public Property IncludePrivateImages As Boolean
        Public Property PageFilter As List(Of Integer)

    End Class

End Namespace
