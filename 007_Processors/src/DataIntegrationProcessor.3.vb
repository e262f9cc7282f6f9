' Reads TIFF image files named by document and page number and matches them against stored
' documents and a data file. File names are parsed into a document number and a page number under
' one of two naming schemes. Pages are grouped into document listings kept in the shared result
' fields, and the existence checks set flags that _DeterminIfImageShouldBeAddedToDocumentPro then
' reads, so those checks must run first for each page. In create-new mode a recursive directory
' walk creates a document when its page 1 is met and attaches later pages to it. The report
' writers put a heading and a count in front of text reports named with the run's start time, and
' those reports must already exist in the output folder.
Imports System.ComponentModel
Imports System.IO
Imports Atalasoft.Imaging.Codec.Tiff
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Events
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.DataIntegrationWizard
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.DAL
Imports System.Text.RegularExpressions
Imports MoreLinq
Imports System.Text

Partial Public Class DataIntegrationProcessor

#Region " Constants "

#End Region

#Region " Fields "


#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Sets AddToDocumentPro from the step choices and from the flags that the existence checks put
    ''' on the page and the document. A page that is non-sequential or duplicated in the source is
    ''' never added by either branch. For any other combination of choices the flag is left
    ''' unchanged.
    ''' </summary>
    Private Sub _DeterminIfImageShouldBeAddedToDocumentPro(ByRef currentPage As Page,
                                                           ByRef currentDocument As DocumentWithPagesListing,
                                                           validationOnly As Boolean)

        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.ImagesOnlyCreateNew Then
            currentPage.AddToDocumentPro = currentDocument.FoundInDocumentPro AndAlso
                                           Not currentPage.FoundInDocumentPro AndAlso Not currentPage.IsNonSequential AndAlso Not currentPage.IsDuplicatedInSource
        ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.ImagesAndDataOrOnlyDataFile Then
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AttachImageToPage Then
                ' Validation requires the document not to be stored yet, while a real run requires
                ' it to be stored. Both require the document number to appear in the data file and
                ' the page not to be stored.
                If validationOnly Then

                    currentPage.AddToDocumentPro = Not currentDocument.FoundInDocumentPro AndAlso Not currentPage.FoundInDocumentPro AndAlso currentPage.DocumentFoundInDataFile AndAlso
                                                   Not currentPage.IsNonSequential AndAlso Not currentPage.IsDuplicatedInSource
                Else
                    currentPage.AddToDocumentPro = currentDocument.FoundInDocumentPro AndAlso
                                                   Not currentPage.FoundInDocumentPro AndAlso currentPage.DocumentFoundInDataFile AndAlso
                                                   Not currentPage.IsNonSequential AndAlso Not currentPage.IsDuplicatedInSource
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks whether the page's document number appears among the documents read from the data
    ''' file.
    ''' </summary>
    Private Sub _HandleDataFileExistenceCheck(ByRef currentDocument As DocumentWithPagesListing, ByRef currentPage As Page, dataResults As DataIntegrationWorkerReadFileResults)
        ' Copied to a local because Visual Basic does not allow a ByRef parameter to be used
        ' inside a lambda.
        Dim documentNumber = currentDocument.DocumentNumber
        currentPage.DocumentFoundInDataFile = dataResults.Documents.Any(Function(y) y.DocumentNumber = documentNumber)

    End Sub

    ''' <summary>
    ''' Looks up the page's document in the store once per document listing and caches the result on
    ''' the listing. DocumentId then holds the stored id, or 0 when the document is absent, so later
    ''' pages of the same listing skip the lookup and go straight to the page check.
    ''' </summary>
    Private Sub _HandleDocumentProExistenceCheck(ByRef currentDocument As DocumentWithPagesListing, ByRef currentPage As Page)

        If Not currentDocument.DocumentId.HasValue Then
            ' Both the existence test and GetDocument are scoped to the department in the shared
            ' settings.
            currentDocument.FoundInDocumentPro = _documentDal.Value.DoesDocumentExist(currentDocument.DocumentNumber,
                                                                                      _wizardData.SharedSettings.DepartmentId)
            If currentDocument.FoundInDocumentPro Then
                Dim document = _documentDal.Value.GetDocument(currentDocument.DocumentNumber,
                                                              _wizardData.SharedSettings.DepartmentId)
                If document IsNot Nothing Then
                    currentDocument.DocumentId = document.DocumentId
                    ' The record date falls back first to the configured default and then to SQL
                    ' Server's smallest datetime value, so in this branch it is set even when the
                    ' stored document has none.
                    currentDocument.DateRecorded = If(document.DateRecorded.HasValue, document.DateRecorded.Value, _wizardData.SharedSettings.DefaultRecordDate.GetValueOrDefault(System.Data.SqlTypes.SqlDateTime.MinValue.Value))
                End If
            Else
                ' Zero marks the document as checked and absent. This gives DocumentId a value so
                ' the lookup is not repeated. Without a default record date, DateRecorded keeps
                ' whatever it had.
                currentDocument.DocumentId = 0
                If _wizardData.SharedSettings.DefaultRecordDate.HasValue Then currentDocument.DateRecorded = _wizardData.SharedSettings.DefaultRecordDate.Value
            End If


        End If

        ' The page check needs a stored id, so pages of absent documents keep their
        ' FoundInDocumentPro value unchanged.
        If currentDocument.FoundInDocumentPro Then
            currentPage.FoundInDocumentPro = _documentDal.Value.DoesPageExist(currentDocument.DocumentId.Value,
                                                                              currentPage.PageNumber)
        End If


    End Sub

    ''' <summary>
    ''' Walks a folder tree for create-new imports: first the files of this folder in name order,
    ''' then each subfolder. The lists in _imagesOnlyCreateNewResults are shared by every level, so
    ''' a document begun in one folder can collect pages from another. When validationOnly is True
    ''' the lists are filled as in a real run, but no document or image is written.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotPossibleToAutomate)>
    Private Sub _RecurseImageDirectoryForImagesOnlyCreateNew(imagesFolder As String, validationOnly As Boolean)
        Dim directoryInfo = New DirectoryInfo(imagesFolder)
        ' Hidden files are left out of both counting and import.
        Dim dirFiles As List(Of FileInfo) = directoryInfo.GetFiles _
        .Where(Function(file) Not file.Attributes.HasFlag(FileAttributes.Hidden)).ToList
        ' Declared outside the loop, so it can keep the previous file's value when a name is not
        ' parsed. The empty document number check below rejects such files.
        Dim pageNumber As String = String.Empty

        ' A document is only created from its page 1 file, so any file of the same document that
        ' is met before page 1 is treated as non-sequential. Sorting is by text, not number: for
        ' document 123, the files 123.1.tif, 123.10.tif and 123.2.tif come in that order.
        For Each file In dirFiles.OrderBy(Function(item) item.Name).ToList
            Dim documentNumber As String = String.Empty
            Dim validFileFormat As Boolean = True
            ' Cancellation is checked before each file, and it also stops the descent into
            ' subfolders below.
            If IsCancelling Then Exit For
            ' This is a case-insensitive substring test, so both .tif and .tiff are taken. Other
            ' files only count toward progress.
            If file.Extension.ToLower.Contains("tif") Then
                Try
                    _imagesOnlyCreateNewResults.TifFilesOnDiskCount += 1
                    ' Parse failures land in the Catch below, the same as a non-numeric page. One
                    ' example is a name with no hyphen in the hyphen format, where Substring gets
                    ' a negative length.
                    _SetDocumentNumberAndPageNumberOld(file, pageNumber, documentNumber)
                    ' Example: in the period format, 123.a.tif parses to page a, which fails
                    ' IsNumeric and is recorded as an invalid name.
                    If String.IsNullOrWhiteSpace(documentNumber) OrElse Not IsNumeric(pageNumber) Then
                        Throw New Exception("Invalid page number")
                    End If
                    If Not _imagesOnlyCreateNewResults.DocumentsInSource.Contains(documentNumber) Then
                        _imagesOnlyCreateNewResults.DocumentsInSource.Add(documentNumber)
                    End If
                Catch ex As Exception
                    ' Each bad name is listed once, even if the same name appears in several
                    ' folders.
                    If Not _imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats.Contains(file.Name) Then
                        _imagesOnlyCreateNewResults.ImagesWithInvalidFileNameFormats.Add(file.Name)
                    End If
                    validFileFormat = False
                End Try

                If validFileFormat Then

                    ' DocumentsCreated is checked as well, because in a real run the documents
                    ' created here are also stored. Their later pages must still be attached
                    ' rather than listed as existing.
                    Dim documentExists = _documentDal.Value.DoesDocumentExist(documentNumber, _wizardData.SharedSettings.DepartmentId)

                    Dim existingDocument = _imagesOnlyCreateNewResults.DocumentsCreated.SingleOrDefault(Function(i) i.DocumentNumber = documentNumber)

                    If documentExists AndAlso existingDocument Is Nothing Then
                        ' Documents stored before this run are only listed, once each, and none of
                        ' their pages are imported in this mode.
                        If Not _imagesOnlyCreateNewResults.ExistingDocuments.Contains(documentNumber) Then
                            _imagesOnlyCreateNewResults.ExistingDocuments.Add(documentNumber)
                        End If
                    Else
                        If (existingDocument Is Nothing) Then
                            ' The listing is added first and then removed again below when this
                            ' first file is not page 1.
                            Dim documentCreated As New AddedDocumentListing With {.DocumentNumber = documentNumber}
                            documentCreated.Pages.Add(pageNumber)
                            _imagesOnlyCreateNewResults.DocumentsCreated.Add(documentCreated)

                            ' IsNumeric passed above, so CInt can convert the page. In validation,
                            ' a page-1 listing stays in DocumentsCreated without the document
                            ' being created, so later pages are still checked against it.
                            If Not validationOnly AndAlso CInt(pageNumber) = 1 Then
                                documentCreated.DocumentId = _AddNewDocument(documentNumber)
                                ' A non-positive id is treated as a failed create, and no image is
                                ' attached.
                                If documentCreated.DocumentId > 0 Then
                                    _AddNewImage(file, documentCreated.DocumentId, pageNumber,
                                             _wizardData.SharedSettings.DefaultRecordDate.GetValueOrDefault(System.Data.SqlTypes.SqlDateTime.MinValue.Value))
                                End If
                            ElseIf Not CInt(pageNumber) = 1 Then
                                ' A document whose first file met is not page 1 is not created.
                                ' Its number goes to NonSequentialPages instead, and each further
                                ' page of it other than 1 is added there once.
                                _imagesOnlyCreateNewResults.DocumentsCreated.Remove(documentCreated)
                                Dim existingNonSequentialPages =
                                    _imagesOnlyCreateNewResults.NonSequentialPages.SingleOrDefault(
                                        Function(i) i.DocumentNumber = documentNumber)
                                If (existingNonSequentialPages Is Nothing) Then
                                    Dim orphanedDocument =
                                        _imagesOnlyCreateNewResults.DocumentsCreated.
                                            SingleOrDefault(Function(i) i.DocumentNumber = documentNumber)
                                    Dim orphanedNonSequentialPages As New NonSequentialPagesListing _
                                    With {.DocumentNumber = documentNumber}
                                    orphanedNonSequentialPages.NonSequentialPages.Add(pageNumber)
                                    orphanedNonSequentialPages.DocumentCreated = (orphanedDocument IsNot Nothing)
                                    _imagesOnlyCreateNewResults.NonSequentialPages.Add(orphanedNonSequentialPages)
                                Else
                                    Dim page =
                                        existingNonSequentialPages.NonSequentialPages.
                                            SingleOrDefault(Function(i) i = pageNumber)

                                    ' A string compared with = Nothing is also True for an empty
                                    ' string, so a page not yet listed is added here.
                                    If page = Nothing Then existingNonSequentialPages.NonSequentialPages.Add(
                                        pageNumber)
                                End If


                            End If
                        Else
                            ' A page already listed for this document is a repeat in the source
                            ' and is skipped without import.
                            Dim page =
                                existingDocument.Pages.SingleOrDefault(Function(i) i = pageNumber)
                            If page = Nothing Then
                                ' _HandleNonSequentialCheckOLD decides from the pages already
                                ' listed whether this page is out of order. Only when it returns
                                ' False is the page listed and, outside validation, its image
                                ' written to the created document.
                                Dim nonSeq = _HandleNonSequentialCheckOLD(pageNumber, documentNumber, existingDocument.DocumentId,
                                                               existingDocument.Pages, _imagesOnlyCreateNewResults.NonSequentialPages)
                                If Not nonSeq Then
                                    existingDocument.Pages.Add(pageNumber)
                                    If Not validationOnly Then _AddNewImage(file, existingDocument.DocumentId, pageNumber,
                                                      _wizardData.SharedSettings.DefaultRecordDate.GetValueOrDefault(System.Data.SqlTypes.SqlDateTime.MinValue.Value))
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Progress is published once for each file processed, whatever its type or outcome.
            DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerReportedProgress)().Publish(0)
        Next
        If Not IsCancelling Then
            ' Subfolders are visited after all files of this folder and share the same result
            ' lists. They are not filtered for the hidden attribute.
            For Each directoryItem In directoryInfo.GetDirectories
                _RecurseImageDirectoryForImagesOnlyCreateNew(directoryItem.FullName, validationOnly)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits a file name into a document number and a page number using the configured naming
    ''' scheme. Format 1 takes the text after the last hyphen, before the extension, as the page.
    ''' For example, ABC-123-4.tif gives hyphens = 2, page 4, and document ABC-123, which is the
    ''' first 13 - (1 + 4 + 1) = 7 characters. Nothing here checks that the page is numeric; the
    ''' callers do that.
    ''' </summary>
    Private Sub _SetDocumentNumberAndPageNumberOld(fileInfo As FileInfo, ByRef pageNumber As String,
                                                   ByRef documentNumber As String)
        If _wizardData.SharedSettings.ImageNameFormatId = 1 Then
            Dim hyphens As Integer = fileInfo.Name.Length - fileInfo.Name.Replace("-", String.Empty).Length
            ' Removing the extension lowercases the name, so the page text is lowercase, while the
            ' document number is cut from the original name and keeps its case. With no hyphen the
            ' page is the whole base name, the cut length works out to -1, and Substring throws.
            pageNumber = fileInfo.Name.ToLower.Replace(fileInfo.Extension.ToLower, String.Empty).Split("-"c)(hyphens)
            documentNumber = fileInfo.Name.Substring(0, fileInfo.Name.Length - (pageNumber.Length + fileInfo.Extension.Length + 1))
        Else
            Dim periods As Integer = fileInfo.Name.Length - fileInfo.Name.Replace(".", String.Empty).Length
            If (periods > 1) Then
                ' Other formats need at least two periods, and the page is the part between
                ' the last two. For "123.4.tif", periods = 2, the page is "4" and the document
                ' number is the first 9 - (1 + 4 + 1) = 3 characters, "123". With fewer
                ' periods there is no document number, and the callers report an invalid name.
                pageNumber = fileInfo.Name.ToLower.Replace(fileInfo.Extension.ToLower, String.Empty).Split("."c)(periods - 1)
                documentNumber = fileInfo.Name.Substring(0, fileInfo.Name.Length - (pageNumber.Length + fileInfo.Extension.Length + 1))
            Else
                ' An empty document number signals an unparsed name. The page keeps whatever value
                ' the caller passed in.
                documentNumber = String.Empty
            End If

        End If
    End Sub

    ''' <summary>
    ''' Parses a file name the same way as _SetDocumentNumberAndPageNumberOld, but converts the page
    ''' to an integer and files it under its document listing in DocumentsFromImages, building the
    ''' listing and the page when they are new. When parsing or conversion throws, it adds a listing
    ''' with no document number holding one invalid page and returns False.
    ''' </summary>
    Private Function _InitializeCurrentDocumentAndPage(fileInfo As FileInfo, ByRef currentPage As Page, ByRef currentDocument As DocumentWithPagesListing) As Boolean

        Dim returnValue = True
        Dim documentNumber As String = String.Empty
        Dim pageNumberFromFile As Integer
        Try
            Dim pageNumber As String

            If _wizardData.SharedSettings.ImageNameFormatId = 1 Then
                Dim hyphens As Integer = fileInfo.Name.Length - fileInfo.Name.Replace("-", String.Empty).Length
                pageNumber = fileInfo.Name.ToLower.Replace(fileInfo.Extension.ToLower, String.Empty).Split("-"c)(hyphens)
                ' CInt throws for a non-numeric page, which sends the file to the Catch as an
                ' invalid format.
                pageNumberFromFile = CInt(pageNumber)
                documentNumber = fileInfo.Name.Substring(0, fileInfo.Name.Length - (pageNumber.Length + fileInfo.Extension.Length + 1))

            Else
                Dim periods As Integer = fileInfo.Name.Length - fileInfo.Name.Replace(".", String.Empty).Length
                ' With fewer than two periods nothing is parsed and no exception is raised. The
                ' file is then filed with an unset document number and page 0 rather than through
                ' the Catch.
                If (periods > 1) Then
                    pageNumber = fileInfo.Name.ToLower.Replace(fileInfo.Extension.ToLower, String.Empty).Split("."c)(periods - 1)
                    pageNumberFromFile = CInt(pageNumber)
                    documentNumber = fileInfo.Name.Substring(0, fileInfo.Name.Length - (pageNumber.Length + fileInfo.Extension.Length + 1))
                End If

            End If

            currentDocument = _imagesOnlyAttachToExistingResults.DocumentsFromImages.SingleOrDefault(Function(i) i.DocumentNumber = documentNumber)

            If (currentDocument Is Nothing) Then
                currentPage = New Page With {.PageNumber = pageNumberFromFile, .AddToDocumentPro = True,
                                                           .FileName = fileInfo.Name, .FullFileName = fileInfo.FullName, .ValidFileFormat = True}
                currentDocument = New DocumentWithPagesListing With
                                               {
                                                   .DocumentNumber = documentNumber,
                                                   .Pages = New List(Of Page) From {currentPage}
                                               }
                _imagesOnlyAttachToExistingResults.DocumentsFromImages.Add(currentDocument)
            Else
                currentPage = currentDocument.Pages.SingleOrDefault(Function(i) i.PageNumber = pageNumberFromFile)
                If (currentPage Is Nothing) Then
                    currentPage = New Page With {.PageNumber = pageNumberFromFile, .AddToDocumentPro = True,
                                                           .FileName = fileInfo.Name, .FullFileName = fileInfo.FullName, .ValidFileFormat = True}
                    currentDocument.Pages.Add(currentPage)
                Else
                    ' A second file for a page already listed is kept in the listing, but it is
                    ' flagged as duplicated and not to be added.
                    ' _DeterminIfImageShouldBeAddedToDocumentPro also excludes such pages.
                    currentPage = New Page With {.PageNumber = pageNumberFromFile, .AddToDocumentPro = False,
                                                           .FileName = fileInfo.Name, .FullFileName = fileInfo.FullName, .ValidFileFormat = True, .IsDuplicatedInSource = True}
                    currentDocument.Pages.Add(currentPage)
                End If
            End If
        Catch ex As Exception
            ' The failed file gets its own listing with no document number, so invalid files are
            ' still reported alongside the parsed ones.
            currentDocument = New DocumentWithPagesListing With
                                           {
                                               .Pages = New List(Of Page) From {New Page With {.AddToDocumentPro = False, .FileName = fileInfo.Name, .FullFileName = fileInfo.FullName, .ValidFileFormat = False}}
                                           }
            _imagesOnlyAttachToExistingResults.DocumentsFromImages.Add(currentDocument)
            returnValue = False
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Tallies files per extension text in results.FileTypes. The first file of an extension adds
    ''' an entry with count 1, and each later file raises that count by one.
    ''' </summary>
    Private Sub _SetFileType(ByRef results As ImageResults, fileInfo As FileInfo)
        If Not results.FileTypes.Any(Function(i) i.StringValue = fileInfo.Extension) Then
            results.FileTypes.Add(New StringIntegerContainer With {.StringValue = fileInfo.Extension, .IntegerValue = 1})
        Else
            Dim existingFileTypeCount = results.FileTypes.SingleOrDefault(Function(i) i.StringValue = fileInfo.Extension)
            existingFileTypeCount.IntegerValue += 1
        End If

    End Sub

    ''' <summary>
    ''' Records a source file name the first time it is seen and otherwise logs it as a duplicate;
    ''' foundSource is the caller's earlier match for the same name, or Nothing. On the first
    ''' repeat, both the earlier path and the current one go into LocationsFound, so a name seen
    ''' three times lists three paths. Later repeats add only their own path.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotPossibleToAutomate)>
    Private Sub _SetSourceAndCheckForDuplicateSourceFile(ByRef results As ImageResults, fileInfo As FileInfo,
                                                         ByRef foundSource As StringValueComboBoxItem)
        If (foundSource Is Nothing) Then
            results.SourceFilesListing.Add(New StringValueComboBoxItem With
                                            {
                                                .DisplayText = fileInfo.Name,
                                                .Value = fileInfo.FullName
                                            })
        Else
            Dim duplicate = results.DuplicateSourceFiles.SingleOrDefault(Function(i) i.FileName = fileInfo.Name)
            If (duplicate Is Nothing) Then
                Dim duplicateFile = New DuplicateFileListing With {.FileName = fileInfo.Name}
                results.DuplicateSourceFiles.Add(duplicateFile)
                ' The entry just added is looked up again by name to fill its locations; it is the
                ' same object as duplicateFile.
                results.DuplicateSourceFiles.SingleOrDefault(Function(i) i.FileName = fileInfo.Name).LocationsFound.Add(foundSource.Value)
                results.DuplicateSourceFiles.SingleOrDefault(Function(i) i.FileName = fileInfo.Name).LocationsFound.Add(fileInfo.FullName)
            Else
                duplicate.LocationsFound.Add(fileInfo.FullName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the file with TiffDocument to read its page count and adds it to the multi-page or
    ''' single-page tally. TifFilesOnDiskCount rises in either case.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotPossibleToAutomate)>
    Private Sub _SetTifFileDetails(ByRef results As ImageResults, fileInfo As FileInfo)
        Dim tiffDocument = New TiffDocument(fileInfo.FullName)
        If (tiffDocument.Pages.Count > 1) Then
            results.MultiPageTiffCount += 1
        Else
            results.SinglePageTiffCount += 1
        End If
        results.TifFilesOnDiskCount += 1
    End Sub

    ''' <summary>
    ''' Puts a title and a count in front of the documents-found reports. The report name is built
    ''' from the step choices, the validation flag and the run's StartTime, so it matches a report
    ''' written earlier in the same run. The file must already exist, since File.ReadAllText throws
    ''' FileNotFoundException otherwise.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotPossibleToAutomate)>
    Private Sub _WriteImagesFoundDocumentsResults(args As DataIntegrationWizardDataArgs, results As ImageResults)
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.ImagesOnlyCreateNew _
                OrElse _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.ImagesAndDataOrOnlyDataFile Then
                If results.DocumentsFoundInDocumentPro.Any() Then

                    Dim typeDescription As String = String.Empty
                    If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeImagesOnly Then
                        typeDescription = images_analyze_docs_found_in_document_pro_file_name
                    ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AttachImageToPage Then
                        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.ImagesOnlyCreateNew Then
                            If args.IsValidating Then
                                typeDescription = images_create_validate_docs_found_in_document_pro_file_name
                            Else
                                typeDescription = images_create_docs_found_in_document_pro_file_name
                            End If
                        Else
                            If args.IsValidating Then
                                typeDescription = images_attach_validate_docs_found_in_document_pro_file_name
                            Else
                                typeDescription = images_attach_docs_found_in_document_pro_file_name
                            End If
                        End If

                    ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.OverwritePages Then
                        If args.IsValidating Then
                            typeDescription = images_attach_validate_docs_found_in_document_pro_file_name
                        Else
                            typeDescription = images_attach_docs_found_in_document_pro_file_name
                        End If
                    End If

                    Dim fileName As String =
                            String.Format("{0}_{1}.txt", typeDescription, StartTime.ToString("yyyyMMddHHmmss"))
                    Dim fileNameAndPath As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
                    Dim documentsFoundInDocuProTextToWrite As New StringBuilder()
                    ' The non-greedy pattern strips one tag at a time, so <b>Title</b> becomes
                    ' Title rather than losing the text between the tags.
                    Dim newBase As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)

                    documentsFoundInDocuProTextToWrite.AppendLine(newBase)
                    ' The N0 format adds group separators and no decimals, so 1234 prints as 1,234
                    ' in cultures that group with commas.
                    documentsFoundInDocuProTextToWrite.AppendLine(String.Format("Number of documents found in Document Pro: {0}", results.DocumentsFoundInDocumentPro.Count.ToString("N0")))
                    documentsFoundInDocuProTextToWrite.AppendLine()

                    ' Reading and then rewriting keeps the earlier report body below the new
                    ' header. The whole file is held in memory while this happens.
                    Dim existingFileContent As String = File.ReadAllText(fileNameAndPath)
                    File.WriteAllText(fileNameAndPath, documentsFoundInDocuProTextToWrite.ToString() & existingFileContent)
                End If
            End If

            ' This block is checked independently of the first one, so a single call can update
            ' both reports in this mode.
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.ImagesAndDataOrOnlyDataFile Then
                If (results.DocumentsFoundInDataFile.Any()) Then
                    Dim typeDescription As String
                    ' Every Step2 choice other than AnalyzeImagesOnly uses the attach report
                    ' names.
                    If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeImagesOnly Then
                        typeDescription = images_analyze_docs_found_in_data_file_file_name_file_name
                    Else
                        If args.IsValidating Then
                            typeDescription = images_attach_validate_docs_found_in_data_file_file_name
                        Else
                            typeDescription = images_attach_docs_found_in_data_file_file_name
                        End If

                    End If


                    Dim fileName As String =
                            String.Format("{0}_{1}.txt", typeDescription, StartTime.ToString("yyyyMMddHHmmss"))
                    Dim fileNameAndPath As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
                    Dim documentsFoundInDataFileTextToWrite As New StringBuilder()
                    Dim newBase As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)

                    documentsFoundInDataFileTextToWrite.AppendLine(newBase)
                    documentsFoundInDataFileTextToWrite.AppendLine(
                        String.Format("Number of documents found in data file: {0}",
                                      results.DocumentsFoundInDataFile.Count.ToString("N0")))
                    documentsFoundInDataFileTextToWrite.AppendLine()
                    Dim existingFileContent As String = File.ReadAllText(fileNameAndPath)
                    File.WriteAllText(fileNameAndPath, documentsFoundInDataFileTextToWrite.ToString() & existingFileContent)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the same tag-stripped title and a count of invalid names in front of this run's invalid
    ''' file formats report. Nothing is written when no invalid names were found, and the report
    ''' must already exist for the read to succeed.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotPossibleToAutomate)>
    Private Sub _WriteAnalyzeImagesInvalidFileFormatResults(args As DataIntegrationWizardDataArgs, results As ImageResults)

        If _wizardData IsNot Nothing AndAlso
           results IsNot Nothing Then

            If results.ImagesWithInvalidFileNameFormats.Any() Then

                Dim fileName As String = String.Format("images_analyze_invalid_file_formats_{0}.txt",
                                                       StartTime.ToString("yyyyMMddHHmmss"))
                Dim fileNameAndPath As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
                Dim totalImagesWithInvalidFileNameFormatTextToWrite As New StringBuilder()
                Dim newBase As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)

                totalImagesWithInvalidFileNameFormatTextToWrite.AppendLine(newBase)
                totalImagesWithInvalidFileNameFormatTextToWrite.AppendLine(String.Format("Number of .tif files with invalid file formats: {0}", results.ImagesWithInvalidFileNameFormats.Count.ToString("N0")))
                totalImagesWithInvalidFileNameFormatTextToWrite.AppendLine()

                Dim existingFileContent As String = File.ReadAllText(fileNameAndPath)
                File.WriteAllText(fileNameAndPath,
                                  totalImagesWithInvalidFileNameFormatTextToWrite.ToString() & existingFileContent)
            End If
        End If
    End Sub


#End Region
End Class
