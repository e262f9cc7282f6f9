Namespace DocuProCommon.POCO

    ''' <summary>
    ''' Where one page image of a document is stored.
    ''' </summary>
    Public Class ImageInfo

        Public Property ImageId As Integer

        Public Property DocumentId As Integer

        Public Property PageNumber As Integer?

        Public Property RelativePath As String

        Public Property Filename As String

    End Class

End Namespace
