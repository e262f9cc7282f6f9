Namespace DocuProCommon.POCO

    ''' <summary>
    ''' An image row found by its stored relative path, for correcting that path.
    ''' </summary>
    Public Class PathCorrectionImage

        Public Property ImageId As Integer

        Public Property DocumentId As Integer?

        Public Property PageNumber As Integer?

        Public Property RelativePath As String

        Public Property Filename As String

    End Class

End Namespace
