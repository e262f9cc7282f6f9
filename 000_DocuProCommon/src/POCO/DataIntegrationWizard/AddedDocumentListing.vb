Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' A document created (or to be created) from image files, with its pages.
    ''' </summary>
    Public Class AddedDocumentListing

        Public Property DocumentNumber As String

        Public Property DocumentId As Integer

        Public Property Pages As New List(Of Integer)

    End Class

End Namespace
