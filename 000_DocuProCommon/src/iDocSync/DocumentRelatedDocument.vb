Namespace DocuProCommon.iDocSync

    ''' <summary>
    ''' A document another document relates to, in the iDoc export.
    ''' </summary>
    Public Class DocumentRelatedDocument

        Public Property DocumentId As Integer

        Public Property RelatedDocumentId As Integer?

        Public Property RelatedDocumentNumber As String

        Public Property Book As String

        Public Property Page As String

        Public Property VolCert As String

        Public Property PartialRelease As Boolean?

        Public Property FullRelease As Boolean?

    End Class

End Namespace
