Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' An image of a document sent to the iDoc web site.
    ''' </summary>
    Public Class DocumentImage

        Public Property DocumentId As Integer

    End Class

End Namespace
