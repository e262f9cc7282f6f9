''' <summary>
''' Defines the document-deletion handler delegate and an observer that attaches to a
''' BrateNoNotifier.
''' </summary>
Public Delegate Sub DocumentDeletedEvent(ByVal sender As Object, ByVal e As DocuProEventArgs(Of Document))

Friend Interface IDocumentObserver
    Sub DocDeleted(ByVal sender As Object, ByVal e As DocuProEventArgs(Of Document))

    Sub AttachEvent(ByVal subject As BrateNoNotifier)
End Interface
