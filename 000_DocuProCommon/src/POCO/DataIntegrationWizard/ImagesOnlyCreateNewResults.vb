Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' What an images-only "create new documents" run found and created.
    ''' </summary>
    Public Class ImagesOnlyCreateNewResults

        ''' <summary>
        ''' Reads 0 until set. Every list below starts empty with each instance.
        ''' </summary>
        Public Property TifFilesOnDiskCount As Integer

        Public Property DocumentsInSource As New List(Of String)

        Public Property ExistingDocuments As New List(Of String)

        Public Property ImagesWithInvalidFileNameFormats As New List(Of String)

        ''' <summary>
        ''' DocumentsCreated holds AddedDocumentListing entries (number, id and pages), while
        ''' DocumentsInSource and ExistingDocuments hold only strings.
        ''' </summary>
        Public Property DocumentsCreated As New List(Of AddedDocumentListing)

        Public Property NonSequentialPages As New List(Of NonSequentialPagesListing)

    End Class

End Namespace
