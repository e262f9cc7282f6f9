' Writes a plain-text report of the images from an "Attach to existing documents" run that were
' not added, or would not be added during validation. It keeps only documents that have at least
' one page not marked for adding, counts their pages under each reason, and writes each count
' followed by the matching file names or page numbers. It needs _imagesOnlyAttachToExistingResults
' and _wizardData to be filled beforehand, and uses StartTime in the file name. A page can meet
' several reasons at once, so the category counts need not add up to the overall total.
Imports System.Data
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports DocuPro.FileLoader
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO.DataIntegrationWizard
Imports SoldaZa
Imports DocuProSecUtil
Imports MoreLinq

Partial Public Class DataIntegrationProcessor

#Region "Internal methods"

#Region "Methods to create output files"

#Region "Method to write images only  'Attach to existing documents' images not added detail file"

    ''' <summary>
    ''' Method to write images only "Attach to existing documents" images not added detail file
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Serialization)>
    Private Sub _WriteImagesOnlyAttachToExistingDocumentsImagesNotAddedDetailFile(validationOnly As Boolean, baseTitle As String, secondaryTitle As String, connectionText As String)
        ' Without results or wizard settings there is nothing to report, so no file is created.
        If _imagesOnlyAttachToExistingResults Is Nothing OrElse _wizardData Is Nothing Then Return

        ' The "validate_" part keeps a validation report apart from a real-run report with the
        ' same start time, and the timestamp is given to the second.
        Dim fileName As String = $"images_attach_{If(validationOnly, "validate_", String.Empty )}images_not_added_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        Dim filePath As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
        Dim sb As New StringBuilder

        ' The non-greedy pattern removes each tag on its own, so markup is stripped from the
        ' review header but the text between tags is kept.
        Dim outputText As String = System.Text.RegularExpressions.Regex.Replace(GetFormattedReviewText(baseTitle, secondaryTitle, connectionText, True), "<.*?>", String.Empty)
        sb.AppendLine(outputText)

        ' Documents whose pages are all marked for adding are left out of every count and list
        ' below. Pages of the kept documents that are marked for adding can still be counted under
        ' the other reasons.
        Dim noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage = _imagesOnlyAttachToExistingResults.DocumentsFromImages.Where(Function(item) item.Pages.Any(Function(image) Not image.AddToDocumentPro)).ToList()

        Dim totalImagesThatHaveNotBeenAdded As Integer = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where Not page.AddToDocumentPro).Count
        ' Pages also duplicated in the source are left out here because the duplicates section
        ' lists them.
        Dim totalImagesThatHaveAlreadyBeenAdded As Integer = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where page.FoundInDocumentPro AndAlso Not page.IsDuplicatedInSource).Count
        Dim totalImagesWithInvalidFileFormats As Integer = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where Not page.ValidFileFormat).Count
        Dim totalDocumentNotInDataFile As Integer = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where Not page.DocumentFoundInDataFile AndAlso page.ValidFileFormat).Count
        ' This test uses the document's FoundInDocumentPro flag, not the page's. For example, a
        ' document that is not found and has three valid-format pages adds 3.
        Dim totalImagesNotFound As Integer = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where Not doc.FoundInDocumentPro AndAlso page.ValidFileFormat).Count
        Dim totalNonSequentialImages As Integer = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where page.IsNonSequential).Count
        Dim totalImagesThatAreDuplicatedInSource = (From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage From page As Page In doc.Pages Where page.IsDuplicatedInSource).Count
        sb.AppendLine($"Total Number of images {If(validationOnly, "that would not be added", "not added")}: {totalImagesThatHaveNotBeenAdded} (files may appear in multiple categories)")
        sb.AppendLine()
        sb.AppendLine($"Number of images that already exist in Document Pro: {totalImagesThatHaveAlreadyBeenAdded.ToString("N0")}")
        sb.AppendLine()
        ' This filter must match the one for totalImagesThatHaveAlreadyBeenAdded, or the listed
        ' files will not agree with the count above them.
        For Each page In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage.SelectMany(Function(doc) doc.Pages.Where(Function(item) item.FoundInDocumentPro AndAlso Not item.IsDuplicatedInSource))
            sb.AppendLine($"  File: {page.FullFileName}")
        Next
        sb.AppendLine()
        sb.AppendLine($"Number of images duplicated in source: {totalImagesThatAreDuplicatedInSource.ToString("N0")}")
        sb.AppendLine()
        For Each page In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage.SelectMany(Function(doc) doc.Pages.Where(Function(item) item.IsDuplicatedInSource))
            sb.AppendLine($"    File: {page.FullFileName}")
        Next
        sb.AppendLine()
        sb.AppendLine($"Number of .tif files with invalid file formats: {totalImagesWithInvalidFileFormats.ToString("N0")}")
        sb.AppendLine()
        For Each page In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage.SelectMany(Function(doc) doc.Pages.Where(Function(item) Not item.ValidFileFormat))
            sb.AppendLine($"  {page.FullFileName}")
        Next
        ' The section on documents missing from the data file appears only for the choice that
        ' attaches images to documents in the source file and also as new documents.
        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.AttachImagesToExistingDocumentsInSourceFileAndAsNewDocuments Then
            sb.AppendLine()
            sb.AppendLine($"Number of images with no matching document in source file: {totalDocumentNotInDataFile.ToString("N0")}")
            sb.AppendLine()
            For Each page In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage.SelectMany(Function(x) x.Pages.Where(Function(item) Not item.DocumentFoundInDataFile AndAlso item.ValidFileFormat))
                sb.AppendLine($"  {page.FullFileName}")
            Next
        End If
        ' For that same choice, this section is left out during validation and shown on a real
        ' run. For every other choice it is always shown.
        If _wizardData.Step1Choice <> DataIntegrationWizardStep1Choice.AttachImagesToExistingDocumentsInSourceFileAndAsNewDocuments OrElse Not validationOnly Then
            sb.AppendLine()
            sb.AppendLine($"Number of images with no matching document in Document Pro: {totalImagesNotFound.ToString("N0")}")
            sb.AppendLine()
            For Each page In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage.SelectMany(Function(x) x.Pages.Where(Function(item) Not x.FoundInDocumentPro AndAlso item.ValidFileFormat))
                sb.AppendLine($"  {page.FullFileName}")
            Next
        End If

        sb.AppendLine()
        sb.AppendLine($"Number of images classified as non-sequential (missing at least one previous page): {totalNonSequentialImages.ToString("N0")}")
        sb.AppendLine()
        ' Only documents with at least one non-sequential page are grouped, so no document number
        ' is printed without pages under it.
        Dim documentsWithNonSequentialImages = From doc As DocumentWithPagesListing In noMatchingPageInDocumentsWithAtLeastOneUnmatchedPage
                                               Where doc.Pages.Any(Function(item) item.IsNonSequential)
        ' Each document number is followed by its non-sequential page numbers, kept in the same
        ' order as doc.Pages.
        Dim nonSequentialImagesByDocument = From doc As DocumentWithPagesListing In documentsWithNonSequentialImages
                Select New With {Key .DocumentNumber = doc.DocumentNumber, Key .PagesNotAdded =
                    (From image As Page In doc.Pages
                     Where image.IsNonSequential).ToList}
        For Each result In nonSequentialImagesByDocument
            sb.AppendLine($"  {result.DocumentNumber}")
            For Each page In result.PagesNotAdded
                sb.AppendLine($"    Page {page.PageNumber}")
            Next
        Next

        sb.AppendLine()
        ' WriteAllText replaces any existing file at this path.
        File.WriteAllText(filePath, sb.ToString)
    End Sub

#End Region

#End Region

#End Region


End Class
