Namespace DocuProCommon.POCO

    ''' <summary>
    ''' A document on the SVQ removal report with the numbers of the documents that list it as related.
    ''' </summary>
    Public Class SVQRemovalItem

        Public Property DocumentID As Integer

        Public Property RelatedDocNumber As String

    End Class

End Namespace
