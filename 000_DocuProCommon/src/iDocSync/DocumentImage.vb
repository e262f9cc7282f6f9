Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' An image of a document in the iDoc export.
    ''' </summary>
    Public Class DocumentImage

        Public Property ImageId As Integer

        Public Property DocumentId As Integer

        Public Property LastModified As DateTime?

        Public Property RelativePath As String

        Public Property Filename As String

        Public Property Page As String

    End Class

End Namespace
