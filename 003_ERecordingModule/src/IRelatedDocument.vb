''' <summary>
''' A reference to a related document by book, page and number, with its stamps.
''' </summary>
Public Interface IRelatedDocument
    Property RelatedBook As String

    Property RelatedDocNumber As String

    Property RelatedPage As String

    Property RelatedStamps As List(Of IRelatedStamp)

End Interface
