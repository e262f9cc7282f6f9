Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the RelatedDocs table.
    ''' </summary>
    Public Class RelatedDocumentEntity

        Public Property PrimaryId As Integer
        Public Property RelatedDocumentNumber As String
        Public Property RelatedBook As String
        Public Property RelatedPage As String
        Public Property RelatedVolCert As String
        Public Property Comments As String
        Public Property RelatedDocumentId As Integer?
        Public Property DocumentId As Integer?
        Public Property RelationId As Integer?
        Public Property PartialRelease As Boolean?
        Public Property FullRelease As Boolean?
        Public Property Released As Boolean?
        Public Property SortOrder As Integer?

    End Class

End Namespace
