Imports DocuProCommon.POCO.Lookups

Namespace DocuProCommon.POCO.DataIntegrationWizard

    ''' <summary>
    ''' What a data integration wizard scan of an image folder found: documents, pages, file names, duplicates and counts.
    ''' </summary>
    Public Class ImageResults

        ''' <summary>
        ''' Every list here is created empty with each instance, so a scan can fill the results with
        ''' Add and a caller can read Count without checking for Nothing.
        ''' </summary>
        Public Property DocumentsFoundInDocumentPro As New List(Of DocumentWithPagesListing)

        Public Property DocumentsNotFoundInDocumentPro As New List(Of DocumentWithPagesListing)

        Public Property DocumentsFoundInDataFile As New List(Of DocumentWithPagesListing)

        Public Property DocumentsNotFoundInDataFile As New List(Of DocumentWithPagesListing)

        Public Property DocumentsFromImages As New List(Of DocumentWithPagesListing)

        ''' <summary>
        ''' DocumentsFromImagesOLD holds bare strings, while DocumentsFromImages holds
        ''' DocumentWithPagesListing entries that carry their pages.
        ''' </summary>
        Public Property DocumentsFromImagesOLD As New List(Of String)

        Public Property ImagesWithInvalidFileNameFormats As New List(Of String)

        Public Property NonSequentialPages As New List(Of NonSequentialPagesListing)

        ''' <summary>
        ''' SourceFilesListing uses StringValueComboBoxItem, and FileTypes uses
        ''' StringIntegerContainer (a string paired with an integer); both types come from other
        ''' namespaces.
        ''' </summary>
        Public Property SourceFilesListing As New List(Of StringValueComboBoxItem)

        Public Property DuplicateSourceFiles As New List(Of DuplicateFileListing)

        Public Property FileTypes As New List(Of StringIntegerContainer)

        ''' <summary>
        ''' The three counts are plain Integers, so they read 0 until set, and 0 cannot be told
        ''' apart from "not counted".
        ''' </summary>
        Public Property TifFilesOnDiskCount As Integer

        Public Property SinglePageTiffCount As Integer

        Public Property MultiPageTiffCount As Integer

    End Class

End Namespace
