Imports System.Text.RegularExpressions
Imports DocuProCommon
Imports DocuProCommon.POCO.DataIntegrationWizard
Imports DocuProDL
Imports MoreLinq

Partial Public Class DataIntegrationProcessor

#Region "Write Results"
#Region "Images Only - Create New Documents"
    ''' <summary>
    ''' Writes the plain-text reports for an images-only "create new documents" run into the output
    ''' folder, then opens that folder in Explorer. The summary file is attempted first and
    ''' unconditionally, and each detail file is attempted only when the matching result list has
    ''' entries. All four files share the same StartTime stamp, so the files from one run sort
    ''' together in the folder.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAddNewDocumentsResults(validationOnly As Boolean, baseTitle As String, secondaryTitle As String,
                                                       connectionText As String)
        ' The summary writer checks for missing results or settings itself, so this call is made
        ' with no guard here.
        _WriteImagesOnlyAddNewDocumentsSummaryFile(validationOnly, baseTitle, secondaryTitle, connectionText)

        ' The created-documents file is attempted only if at least one document was (or would be)
        ' created, so an empty run produces no such file.
        If _imagesOnlyCreateNewResults.DocumentsCreated.Any() Then _
            _WriteImagesOnlyAddNewDocumentsDocsAddedDetailFile(
                validationOnly, baseTitle, secondaryTitle, connectionText)

        ' Non-sequential documents that were still created do not trigger this file. They appear
        ' only in the summary and the non-sequential pages file.
        If _imagesOnlyCreateNewResults.ExistingDocuments.Any() OrElse
           _imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats.Any() OrElse
           _imagesOnlyCreateNewResults.NonSequentialPages.Any(Function(item As NonSequentialPagesListing) Not item.DocumentCreated) _
            Then _WriteImagesOnlyAddNewDocumentsDocsNotAddedDetailFile(
                                                                    validationOnly, baseTitle, secondaryTitle, connectionText)

        ' Any listing, whether its document was created or not, triggers this file, so it overlaps
        ' both the created and the not-created reports.
        If _imagesOnlyCreateNewResults.NonSequentialPages.Any() Then _
                    _WriteImagesOnlyAddNewDocumentsNonSequentialPagesFile(validationOnly, baseTitle, secondaryTitle, connectionText)
        ' Explorer opens whichever detail files were written. Only the summary is attempted every
        ' time.
        Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)

    End Sub

    ''' <summary>
    ''' Builds the headline counts for a create-new-documents run and writes them to a summary file
    ''' whose name follows the same prefix, validate_ marker and timestamp pattern as the detail
    ''' files written by the same run.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAddNewDocumentsSummaryFile(validationOnly As Boolean, baseTitle As String, secondaryTitle As String,
                                                           connectionText As String)
        ' With no results or settings, no summary is written.
        If _imagesOnlyCreateNewResults Is Nothing OrElse _wizardData Is Nothing Then _
                    Exit Sub

        ' The validate_ prefix keeps validation reports apart from real-run reports. All files
        ' from one run share the StartTime stamp.
        Dim shortFileName As String = $"images_create_{If(validationOnly, "validate_", String.Empty)}summary_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        ' If the output folder does not exist, the WriteAllText call below throws
        ' DirectoryNotFoundException, and the exception is not caught here.
        Dim fileName As String = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, shortFileName)

        Dim sb As New Text.StringBuilder

        Dim TitleText As String
        TitleText = GetFormattedReviewText(baseTitle, secondaryTitle, connectionText,
                                            True)
        ' The lazy pattern strips each markup tag separately, so the plain-text report keeps the
        ' text between tags. Any literal text in angle brackets in a title is removed too.
        TitleText = Regex.Replace(TitleText, "<.*?>", String.Empty)

        ' Pools three kinds of rejects into one string list: existing document numbers, document
        ' numbers from non-sequential listings, and invalid file names. Only the distinct count of
        ' this list is reported.
        Dim images As New List(Of String)
        images.AddRange(_imagesOnlyCreateNewResults.ExistingDocuments)
        ' DistinctBy (MoreLinq) keeps the first listing for each document number, so each number
        ' is added once from this source. Repeats across sources are removed later by Distinct.
        ' For example, existing {A, B}, non-sequential {B, C} and invalid {x.tif} pool to A, B, B,
        ' C, x.tif, which reports 4.
        images.AddRange(_imagesOnlyCreateNewResults.NonSequentialPages.DistinctBy(Function(item) item.DocumentNumber).
                                                        Select(Function(item) item.DocumentNumber).ToList())
        images.AddRange(_imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats)

        sb.AppendLine(TitleText)
        ' N0 adds culture-specific group separators with no decimals, so 1234 shows as 1,234 in
        ' en-US.
        sb.AppendLine($"Number of .tif files found in source directory: {_imagesOnlyCreateNewResults.TifFilesOnDiskCount.ToString("N0")}")
        sb.AppendLine($"Number of documents found in source files: {_imagesOnlyCreateNewResults.DocumentsInSource.Count.ToString("N0")}")
        sb.AppendLine(
            $"Number of documents {If(validationOnly, "that would be created", "created")}: {_imagesOnlyCreateNewResults.DocumentsCreated.Count.ToString("N0")}")
        ' Distinct here is ordinal string equality, so the same document number from two sources
        ' is counted once, but differently cased spellings are counted separately.
        sb.AppendLine(
            $"Number of images {If(validationOnly, "that would not generate documents (or be added to documents)", "that did not generate documents and were not added to documents")}: {images.Distinct().Count.ToString("N0")}")

        ' Repeated entries in ExistingDocuments are counted once. The invalid-format count below
        ' is not de-duplicated.
        sb.AppendLine($"  Number of documents that already exist: {_imagesOnlyCreateNewResults.ExistingDocuments.Distinct().Count.ToString("N0")}")
        ' These two lines count listings rather than pages, split by DocumentCreated. Together
        ' they equal the NonSequentialPages count.
        sb.AppendLine(
            $"  Number of documents created where pages were not added due to missing previous pages: {_imagesOnlyCreateNewResults.NonSequentialPages.Where(Function(item) item.DocumentCreated).Count.ToString("N0")}")
        sb.AppendLine(
            $"  Number of documents not created due to missing page 1: {_imagesOnlyCreateNewResults.NonSequentialPages.Where(Function(item) Not item.DocumentCreated).Count.ToString("N0")}")
        sb.AppendLine(
            $"  Number of .tif files with invalid file formats: {_imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats.Count.ToString("N0")}")

        ' WriteAllText replaces any existing file with the same name.
        System.IO.File.WriteAllText(fileName, sb.ToString)
    End Sub

    ''' <summary>
    ''' Writes the documents created (or that would be created) from the images, each with its pages, to a timestamped
    ''' text file in the output folder.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAddNewDocumentsDocsAddedDetailFile(validationOnly As Boolean, baseTitle As String, secondaryTitle As String,
                                                                   connectionText As String)
        ' The same guard as the summary writer, so a missing result object quietly skips this file
        ' even when the caller saw created documents.
        If _imagesOnlyCreateNewResults Is Nothing OrElse _wizardData Is Nothing Then _
                    Exit Sub

        Dim shortFileName As String = $"images_create_{If(validationOnly, "validate_", String.Empty)}docs_created_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        Dim fileName As String = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, shortFileName)

        Dim sb As New Text.StringBuilder
        ' The title is stripped of markup in the same way as in the summary, so all the plain-text
        ' reports open with identical headers.
        sb.AppendLine(Regex.Replace(GetFormattedReviewText(baseTitle, secondaryTitle, connectionText, True), "<.*?>", String.Empty))
        sb.AppendLine(
            $"Number of documents {If(validationOnly, "that would be created", "created")}: {_imagesOnlyCreateNewResults.DocumentsCreated.Count.ToString("N0")}")
        ' Sums each created document's page count. With no documents the sum is 0 and the report
        ' shows 0.
        sb.AppendLine(
            $"Number of images {If(validationOnly, "that would be added", "added")}: {_imagesOnlyCreateNewResults.DocumentsCreated.Sum(Function(item) item.Pages.Count).ToString("N0")}")
        sb.AppendLine()

        ' Document numbers are sorted with the default string comparer, which is culture-aware
        ' rather than numeric, so DOC10 lists before DOC9. Each document is followed by its
        ' indented pages and a blank line.
        For Each document In _imagesOnlyCreateNewResults.DocumentsCreated.OrderBy(Function(item) item.DocumentNumber).ToList()
            sb.AppendLine(document.DocumentNumber)
            For Each pageNumber In document.Pages.OrderBy(Function(item) item).ToList()
                sb.AppendLine($"  Page {pageNumber}")
            Next
            sb.AppendLine()
        Next

        System.IO.File.WriteAllText(fileName, sb.ToString)
    End Sub

    ''' <summary>
    ''' Writes the images that did not (or would not) generate documents to a timestamped text file in the output folder:
    ''' documents that already exist, documents without page 1, and files with invalid names.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAddNewDocumentsDocsNotAddedDetailFile(validationOnly As Boolean, baseTitle As String, secondaryTitle As String,
                                                                      connectionText As String)
        ' Skips the file when either the results or the settings are missing, matching the other
        ' writers.
        If _imagesOnlyCreateNewResults Is Nothing OrElse _wizardData Is Nothing Then _
                    Exit Sub

        Dim shortFileName As String = $"images_create_{If(validationOnly, "validate_", String.Empty)}docs_not_created_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        Dim fileName As String = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, shortFileName)

        ' Only listings whose document was not created belong in this report. Listings whose
        ' document was still created appear only in the non-sequential pages file.
        Dim notCreated = _imagesOnlyCreateNewResults.NonSequentialPages.Where(Function(item) Not item.DocumentCreated).OrderBy(Function(item) item.DocumentNumber).ToList()

        Dim sb As New Text.StringBuilder
        sb.AppendLine(Regex.Replace(GetFormattedReviewText(baseTitle, secondaryTitle, connectionText, True), "<.*?>", String.Empty))
        sb.AppendLine($"Number of documents that already exist: {_imagesOnlyCreateNewResults.ExistingDocuments.Distinct().Count.ToString("N0")}")
        sb.AppendLine()
        ' The existing numbers are de-duplicated before sorting, so the listing length matches the
        ' count printed just above it.
        For Each documentNumber In _imagesOnlyCreateNewResults.ExistingDocuments.Distinct().OrderBy(Function(item) item).ToList()
            sb.AppendLine($"  {documentNumber}")
        Next
        sb.AppendLine()
        sb.AppendLine($"Number of documents {If(validationOnly, "that would not be created", "not created")} due to missing page 1: {notCreated.Count.ToString("N0")}")
        sb.AppendLine()
        ' Each uncreated document is followed by its missing-predecessor pages, indented one level
        ' deeper than the document number. No blank line separates the documents in this section.
        For Each listing In notCreated
            sb.AppendLine($"  {listing.DocumentNumber}")
            For Each pageNumber In listing.NonSequentialPages.OrderBy(Function(item) item).ToList()
                sb.AppendLine($"    Page {pageNumber}")
            Next
        Next
        sb.AppendLine()
        sb.AppendLine($"Number of .tif files with invalid file formats: {_imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats.Count.ToString("N0")}")
        sb.AppendLine()
        ' The invalid file names are listed sorted but not de-duplicated, so a repeated name is
        ' printed as many times as it appears in the list.
        For Each imageName In _imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats.OrderBy(Function(item) item).ToList()
            sb.AppendLine($"  {imageName}")
        Next

        System.IO.File.WriteAllText(fileName, sb.ToString)
    End Sub

    ''' <summary>
    ''' Writes the pages that came without one of their previous pages, by document, to a timestamped text file in the
    ''' output folder.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAddNewDocumentsNonSequentialPagesFile(validationOnly As Boolean, baseTitle As String, secondaryTitle As String,
                                                                      connectionText As String)
        ' Writes nothing when either the results or the settings are missing, matching the other
        ' writers.
        If _imagesOnlyCreateNewResults Is Nothing OrElse _wizardData Is Nothing Then _
                    Exit Sub

        Dim shortFileName As String = $"images_create_{If(validationOnly, "validate_", String.Empty)}non_sequential_pages_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        Dim fileName As String = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, shortFileName)

        Dim sb As New Text.StringBuilder
        sb.AppendLine(Regex.Replace(GetFormattedReviewText(baseTitle, secondaryTitle, connectionText, True), "<.*?>", String.Empty))
        ' This counts listings, and each listing is printed below as one document block. The image
        ' total on the next line sums the page lists inside those listings.
        sb.AppendLine($"Total # of documents that have non-sequential pages: {_imagesOnlyCreateNewResults.NonSequentialPages.Count.ToString("N0")}")
        sb.AppendLine(
            $"Total # of images classified as non-sequential (missing at least one previous page): {_imagesOnlyCreateNewResults.NonSequentialPages.Sum(Function(item) item.NonSequentialPages.Count).ToString("N0")}")
        sb.AppendLine()

        For Each listing In _imagesOnlyCreateNewResults.NonSequentialPages.OrderBy(Function(item) item.DocumentNumber).ToList()
            ' The nested If picks one of four labels from DocumentCreated and validationOnly. For
            ' example, a created document in a validation run reads "DOC1 (document would be
            ' created)".
            sb.AppendLine($"{listing.DocumentNumber} ({If(listing.DocumentCreated, If(validationOnly, "document would be created", "document created"), If(validationOnly, "document would not be created", "document not created"))})")
            For Each pageNumber In listing.NonSequentialPages.OrderBy(Function(item) item).ToList()
                sb.AppendLine($"  Page {pageNumber}")
            Next
            sb.AppendLine()
        Next

        System.IO.File.WriteAllText(fileName, sb.ToString)
    End Sub
#End Region

#Region "Images Only - Add to Existing Documents"
    ''' <summary>
    ''' Writes the summary of an images-only "attach to existing documents" run to a timestamped text file in the output
    ''' folder: files, documents found or not in Document Pro, images added or not, and why.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAttachToExistingDocumentsSummaryFile(args As Arguments.DataIntegrationWizardDataArgs)
        ' The attach-mode writers take their results from _imagesOnlyAttachToExistingResults
        ' rather than the create-mode results, and they use the same output folder and timestamp.
        If _imagesOnlyAttachToExistingResults Is Nothing OrElse _wizardData Is Nothing Then _
                    Exit Sub

        ' Unlike the other writers, this one reads the validation flag and the title pieces from
        ' the wizard arguments rather than from separate parameters.
        Dim validationOnly As Boolean = args.IsValidating
        Dim shortFileName As String = $"images_attach_{If(validationOnly, "validate_", String.Empty)}summary_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        Dim fileName As String = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, shortFileName)

        ' Entries with a blank document number are left out of every document count in this
        ' report.
        Dim documents = _imagesOnlyAttachToExistingResults.DocumentsFromImages.Where(Function(item) Not String.IsNullOrWhiteSpace(item.DocumentNumber)).ToList()
        ' Pages are taken from every entry, including those with a blank document number. As a
        ' result, the .tif count and all the image counts include images whose entries were
        ' dropped from the document counts.
        Dim pages = _imagesOnlyAttachToExistingResults.DocumentsFromImages.SelectMany(Function(item) item.Pages).ToList()

        Dim sb As New Text.StringBuilder
        sb.AppendLine(Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty))
        sb.AppendLine($"Number of .tif files found in source directory: {pages.Count.ToString("N0")}")
        sb.AppendLine($"Number of documents found in source files: {documents.Count.ToString("N0")}")
        ' The found and not-found document counts split the filtered list on FoundInDocumentPro,
        ' so together they equal the documents-in-source count.
        sb.AppendLine($"Number of documents found in Document Pro: {documents.Where(Function(item) item.FoundInDocumentPro).Count.ToString("N0")}")
        sb.AppendLine($"Number of documents not found in Document Pro: {documents.Where(Function(item) Not item.FoundInDocumentPro).Count.ToString("N0")}")
        sb.AppendLine(
            $"Number of images {If(validationOnly, "that would be added", "added")}: {pages.Where(Function(item) item.AddToDocumentPro).Count.ToString("N0")}")
        sb.AppendLine(
            $"Number of images {If(validationOnly, "that would not be added", "not added")}: {pages.Where(Function(item) Not item.AddToDocumentPro).Count.ToString("N0")}")
        ' Pages duplicated in the source are excluded here and counted on the next line instead,
        ' so no page is counted in both of these two lines.
        sb.AppendLine($"  Number of images that already exist in Document Pro: {pages.Where(Function(item) item.FoundInDocumentPro AndAlso Not item.IsDuplicatedInSource).Count.ToString("N0")}")
        sb.AppendLine($"  Number of images duplicated in source: {pages.Where(Function(item) item.IsDuplicatedInSource).Count.ToString("N0")}")
        ' The last two reasons are counted independently of the lines above, so one page can
        ' appear under more than one reason.
        sb.AppendLine($"  Number of images classified as non-sequential (missing at least one previous page): {pages.Where(Function(item) item.IsNonSequential).Count.ToString("N0")}")
        sb.AppendLine($"  Number of .tif files with invalid file formats: {pages.Where(Function(item) Not item.ValidFileFormat).Count.ToString("N0")}")

        System.IO.File.WriteAllText(fileName, sb.ToString)
    End Sub

    ''' <summary>
    ''' Lists, one line per image, the pages flagged AddToDocumentPro in an attach run, grouped by
    ''' document, after two counts. The file is written only when both the attach results and the
    ''' settings are present.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.FileIO)>
    Private Sub _WriteImagesOnlyAttachToExistingDocumentsImagesAddedDetailFile(validationOnly As Boolean, baseTitle As String,
                                                                               secondaryTitle As String, connectionText As String)
        ' Nothing is written unless both the results and the settings are present.
        If _imagesOnlyAttachToExistingResults IsNot Nothing AndAlso _wizardData IsNot Nothing Then

            Dim shortFileName As String =
                    $"images_attach_{If(validationOnly, "validate_", String.Empty)}images_added_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Dim fileName As String = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, shortFileName)

            Dim sb As New Text.StringBuilder

            Dim TitleText As String
            TitleText = GetFormattedReviewText(baseTitle, secondaryTitle, connectionText, True)
            TitleText = Regex.Replace(TitleText, "<.*?>", String.Empty)
            sb.AppendLine(TitleText)

            ' Documents with no page flagged AddToDocumentPro are left out of both counts and the
            ' listing.
            Dim documents As List(Of DocumentWithPagesListing) =
                    _imagesOnlyAttachToExistingResults.DocumentsFromImages.Where(
                        Function(item) item.Pages.Any(Function(image) image.AddToDocumentPro)).ToList()

            ' Pairs each kept document number with only its flagged pages, so the count and the
            ' listing below both ignore pages that were not added.
            Dim pagesList = documents.
                Select(Function(doc) New With {.DocumentNumber = doc.DocumentNumber, .PagesAdded = doc.Pages.Where(Function(page) page.AddToDocumentPro).ToList()}).
                ToList()

            ' This count includes only documents with at least one flagged page, not every
            ' document that was found.
            sb.AppendLine(
                $"Number of documents found that images {If(validationOnly, "will be added to", "were added to")}: {documents.Count.ToString("N0")}")
            sb.AppendLine(
                $"Number of images {If(validationOnly, "that would be added", "added")}: {pagesList.Sum(Function(item) item.PagesAdded.Count).ToString("N0")}")
            sb.AppendLine()

            For Each page In pagesList
                ' Pages are sorted within each document, while documents keep their source order.
                For Each image In page.PagesAdded.OrderBy(Function(item) item.PageNumber).ToList()
                    ' Each line reads like "DOC1 - Page 3". No blank line or header separates the
                    ' documents, so the document number is repeated on every line.
                    sb.AppendLine($"{page.DocumentNumber} - Page {image.PageNumber}")
                Next
            Next

            ' As in the other writers, an existing file with the same timestamped name is
            ' overwritten, and I/O errors are not caught here.
            System.IO.File.WriteAllText(fileName, sb.ToString)
        End If
    End Sub

#End Region
#End Region

End Class
