' Writes plain-text reports that summarize an image analysis run into the shared output folder.
' _WriteAnalyzeImagesResultsToFiles calls each report writer in turn, passing the same args and
' results to all of them. Each writer starts with the review header text, stripped of markup tags,
' then adds counts and listings. It names its file with a fixed prefix plus StartTime as
' yyyyMMddHHmmss, so all files from one run share that suffix. Writers return early when
' _wizardData or results is Nothing, and most write nothing when their collection is empty.
Imports DocuPro.Common
Imports DocuPro.Common.BulkInserter
Imports DocuPro.DataIO
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.DataIntegrationWizard
Imports SoldaZa
Imports SoldaZa.DIObjects
Imports Entities = DocuProCommon.POCO.DataIntegrationWizard.Entities
Imports Ionic.Zip
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Transactions
Imports Renci.SshNet
Imports EncodingType = DocuProCommon.Enums.EncodingType
Imports SpecialCharacters = DocuProCommon.Core.SpecialCharacters

Partial Public Class DataIntegrationProcessor

#Region "ANALYZE IMAGES HELPER METHODS"

    ''' <summary>
    ''' Writes the main summary file: the header, overall tif and document counts, and then one pair
    ''' of found/not-found counts chosen by Step1Choice. Any other Step1Choice gets neither pair.
    ''' The file ends with a breakdown by file extension.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IMPLEMENTATION_NOT_FINISHED)>
    Private Sub _WriteAnalyzeImagesMainResults(
                                          args As DataIntegrationWizardDataArgs,
                                          results As ImageResults)
        ' add results to output file
        If results Is Nothing OrElse _wizardData Is Nothing Then Return
        ' StartTime gives a 14-digit stamp down to the second, and File.WriteAllText replaces an
        ' existing file, so a second write with the same StartTime overwrites this report.
        Dim fileName = $"images_analyze_summary_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
        Dim sb = New StringBuilder
        ' The lazy pattern removes each tag separately, so "<b>Title</b> x" becomes "Title x". A
        ' greedy pattern would delete everything from the first "<" to the last ">".
        Dim processText =
               Regex.Replace(
                   GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True),
                   "<.*?>", String.Empty)
        sb.AppendLine(processText)
        ' The "N0" format uses the current culture's group separator and no decimals, so 12345
        ' becomes "12,345" under an English culture.
        sb.AppendLine($"Number of .tif files in source directory (including subdirectories): {results.TifFilesOnDiskCount.ToString("N0")}")
        sb.AppendLine($"Number of single page .tif files in source directory (including subdirectories): {results.SinglePageTiffCount.ToString("N0")}")
        sb.AppendLine($"Number of multi-page .tif files in source directory (including subdirectories): {results.MultiPageTiffCount.ToString("N0")}")
        sb.AppendLine($"Number of .tif files with invalid file formats: {results.ImagesWithInvalidFileNameFormats.Count.ToString("N0")}")
        sb.AppendLine($"Number of documents found in source files: {results.DocumentsFromImagesOLD.Count.ToString("N0")}")
        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.RETRIEVE_DOCUMENTS_FROM_DOCUMENT_PRO Then
            sb.AppendLine($"Number of documents found in Document Pro: {results.DocumentsFoundInDocumentPro.Count.ToString("N0")}")
            sb.AppendLine($"Number of documents not found in Document Pro: {results.DocumentsNotFoundInDocumentPro.Count.ToString("N0")}")
        ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.RETRIEVE_DOCUMENTS_FROM_DATA_FILE Then
            sb.AppendLine($"Number of documents found in data file: {results.DocumentsFoundInDataFile.Count.ToString("N0")}")
            sb.AppendLine($"Number of documents not found in data file: {results.DocumentsNotFoundInDataFile.Count.ToString("N0")}")
        End If
        sb.AppendLine($"Number of documents that have non-sequential pages: {results.NonSequentialPages.Count.ToString("N0")}")
        ' This counts images, not documents: two listings missing 2 and 3 pages report 5 here,
        ' while the line above reports 2.
        sb.AppendLine(
            $"Number of images classified as non-sequential (missing at least one previous page): {results.NonSequentialPages.Sum(Function(item) item.NonSequentialPages.Count).ToString("N0")}")
        sb.AppendLine($"Number of images duplicated in the source location: {results.DuplicateSourceFiles.Count.ToString("N0")}")
        sb.AppendLine()
        sb.AppendLine($"File Extension Breakdown")
        ' Extensions are sorted alphabetically by their string value. The counts are printed raw,
        ' without "N0" grouping.
        For Each fileType As StringIntegerContainer In results.FileTypes.OrderBy(Function(type) type.StringValue).ToList()
            sb.AppendLine($"{fileType.StringValue}: {fileType.IntegerValue}")
        Next
        File.WriteAllText(outputFile, sb.ToString())

    End Sub

    ''' <summary>
    ''' Writes one file listing every document with non-sequential pages and the page numbers
    ''' involved. No file is written when there are none.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IMPLEMENTATION_NOT_FINISHED)>
    Private Sub _WriteAnalyzeImagesNonSequentialPagesResults(
                                          args As DataIntegrationWizardDataArgs,
                                          results As ImageResults)
        ' add results to output file
        If _wizardData Is Nothing OrElse results Is Nothing Then Return
        If results.NonSequentialPages.Any Then
            Dim fileName = $"images_analyze_non_sequential_pages_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)

            Dim sb = New StringBuilder
            Dim processText =
               Regex.Replace(
                   GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True),
                   "<.*?>", String.Empty)
            sb.AppendLine(processText)
            sb.AppendLine($"Total # of documents that have non-sequential pages: {results.NonSequentialPages.Count.ToString("N0")}")
            sb.AppendLine(
                $"Total # of images classified as non-sequential (missing at least one previous page): {results.NonSequentialPages.Sum(Function(item) item.NonSequentialPages.Count).ToString("N0")}")
            sb.AppendLine()

            Dim listing As NonSequentialPagesListing
            ' Documents are ordered by their number as a string, so "10" sorts before "9". Their
            ' pages are sorted ascending and indented two spaces, with a blank line after each
            ' document.
            For Each listing In results.NonSequentialPages.OrderBy(Function(item) item.DocumentNumber).ToList()
                sb.AppendLine(listing.DocumentNumber)
                Dim pageNumber As Integer
                For Each pageNumber In listing.NonSequentialPages.OrderBy(Function(item) item).ToList()
                    sb.AppendLine($"  Page {pageNumber}")
                Next
                sb.AppendLine()
            Next

            File.WriteAllText(outputFile, sb.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Writes a count header for documents that were not found. The target file depends on
    ''' Step1Choice: documents checked against Document Pro use one fixed name, and documents
    ''' checked against a data file use a name chosen from Step2Choice and IsValidating.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IMPLEMENTATION_NOT_FINISHED)>
    Private Sub _WriteImagesNotFoundDocumentsResults(
                                          args As DataIntegrationWizardDataArgs,
                                          results As ImageResults)
        ' add results to output file
        If _wizardData Is Nothing OrElse results Is Nothing Then Return
        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.RETRIEVE_DOCUMENTS_FROM_DOCUMENT_PRO AndAlso
            results.DocumentsNotFoundInDocumentPro.Any Then
            Dim fileName = $"images_analyze_docs_not_found_in_document_pro_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
            Dim sb = New StringBuilder
            Dim processText =
                   Regex.Replace(
                       GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True),
                       "<.*?>", String.Empty)
            sb.AppendLine(processText)
            sb.AppendLine(
                $"Number of documents not found in Document Pro: {results.DocumentsNotFoundInDocumentPro.Count.ToString("N0")}")
            sb.AppendLine()
            ' The header is prepended rather than written alone. The existing text at this path is
            ' read first and appended after the new header. A file must therefore already exist
            ' here, and whatever it holds is kept below the count.
            Dim currentText = File.ReadAllText(outputFile)
            File.WriteAllText(outputFile, sb.ToString() & currentText)
        ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.RETRIEVE_DOCUMENTS_FROM_DATA_FILE AndAlso
                results.DocumentsNotFoundInDataFile.Any Then
            ' Step1Choice is already the data-file choice inside this block. Only
            ' ANALYZE_THE_IMAGES gets the analyze name, and every other Step2Choice falls to the
            ' attach branch below.
            Dim fileNameTitle As String = String.Empty
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.ANALYZE_THE_IMAGES Then
                fileNameTitle = images_analyze_docs_not_found_in_data_file_file_name
            ElseIf _wizardData.Step1Choice <> DataIntegrationWizardStep1Choice.RETRIEVE_DOCUMENTS_FROM_DATA_FILE AndAlso
                _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CREATE_NEW_KCD_AND_LOAD_DOCUMENTS_AND_IMAGES Then
                If args.IsValidating Then
                    fileNameTitle = images_create_validate_docs_not_found_in_data_file_file_name
                Else
                    fileNameTitle = images_create_docs_not_found_in_data_file_file_name
                End If
            ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.RETRIEVE_DOCUMENTS_FROM_DATA_FILE OrElse
                _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.ATTACH_IMAGES_TO_EXISTING_KCD Then
                If args.IsValidating = True Then
                    fileNameTitle = images_attach_validate_docs_not_found_in_data_file_file_name
                Else
                    fileNameTitle = images_attach_docs_not_found_in_data_file_file_name
                End If
            End If
            ' This produces "<title>_<14-digit stamp>.txt", matching the stamp format used by the
            ' other report files of the same run.
            Dim fileName = String.Format("{0}_{1}.txt",
                                             fileNameTitle, StartTime.ToString("yyyyMMddHHmmss"))
            Dim outputFile =
                    Path.Combine(
                        _wizardData.SharedSettings.OutputFileFolder,
                        fileName)
            Dim sb = New StringBuilder
            Dim processText =
                   Regex.Replace(
                       GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True),
                       "<.*?>", String.Empty)
            sb.AppendLine(processText)
            sb.AppendLine(
                $"Number of documents not found in data file: {results.DocumentsNotFoundInDataFile.Count.ToString("N0")}")
            sb.AppendLine()
            ' As in the Document Pro branch, the count header goes before the existing content of
            ' the file at this path, so that file is expected to exist already.
            Dim currentText = File.ReadAllText(outputFile)
            File.WriteAllText(outputFile, sb.ToString() & currentText)
        End If
    End Sub

    ''' <summary>
    ''' Writes each report in a fixed order. Each writer decides for itself whether its file is
    ''' produced. The non-sequential pages writer is called only when listings exist, and it also
    ''' checks this itself.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IMPLEMENTATION_NOT_FINISHED)>
    Private Sub _WriteAnalyzeImagesResultsToFiles(
                                          args As DataIntegrationWizardDataArgs,
                                          results As ImageResults)
        ' add results to output file
        _WriteAnalyzeImagesMainResults(args, results)
        _WriteImagesFoundDocumentsResults(args, results)
        _WriteImagesNotFoundDocumentsResults(args, results)
        _WriteAnalyzeImagesSourceDuplicateResults(args, results)
        _WriteAnalyzeImagesInvalidFileFormatResults(args, results)
        If results.NonSequentialPages.Any Then
            _WriteAnalyzeImagesNonSequentialPagesResults(args, results)
        End If

    End Sub

    ''' <summary>
    ''' Writes one file listing every image file name found more than once in the source location,
    ''' with all the places it was found. No file is written when there are no duplicates.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.IMPLEMENTATION_NOT_FINISHED)>
    Private Sub _WriteAnalyzeImagesSourceDuplicateResults(
                                          args As DataIntegrationWizardDataArgs,
                                          results As ImageResults)
        ' add results to output file
        If _wizardData Is Nothing OrElse results Is Nothing Then Return
        If results.DuplicateSourceFiles.Any Then
            Dim fileName = $"images_analyze_duplicate_source_files_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)

            Dim sb = New StringBuilder
            Dim processText =
                   Regex.Replace(
                       GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True),
                       "<.*?>", String.Empty)
            sb.AppendLine(processText)
            sb.AppendLine($"Number of images duplicated in the source location: {results.DuplicateSourceFiles.Count.ToString("N0")}")
            sb.AppendLine()

            Dim listing As DuplicateFileListing
            For Each listing In results.DuplicateSourceFiles.OrderBy(Function(item) item.FileName).ToList()
                ' Each duplicate name is followed by its instance count. Its locations are then
                ' sorted as strings and indented with a tab, and a blank line separates one file
                ' name from the next.
                sb.AppendLine($"{listing.FileName}: {listing.LocationsFound.Count.ToString("N0")} instances")
                Dim location As String
                For Each location In listing.LocationsFound.OrderBy(Function(item) item).ToList()
                    sb.AppendLine($"{vbTab}{location}")
                Next
                sb.AppendLine()
            Next
            ' The whole report is written in a single call, so a failure while building the text
            ' leaves no partial file.
            File.WriteAllText(outputFile, sb.ToString())
        End If
    End Sub

#End Region


End Class
