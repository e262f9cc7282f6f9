Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' An image of a document sent to the iDoc web site.
    ''' </summary>
    Public Class DocumentImage

        Public Property DocumentId As Integer

        Public Property ImageId As Integer

        Public Property LastModified As DateTime?

        Public Property RelativePath As String

        Public Property Filename As String

        Public Property Page As String

    End Class

End Namespace
