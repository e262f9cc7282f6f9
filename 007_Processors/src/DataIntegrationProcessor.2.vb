' Walks folders of TIFF page images, works out which document and page each image belongs to, and
' sorts that document into found or not-found listings against the document store or an imported
' data file. The four _HandleDocumentFromImage methods each keep one listing per document number
' inside an ImageResults. Each adds pages without repeats and, on a document's first sighting, can
' append its number to a text file in the output folder whose name carries StartTime.
' _RecurseImageDirectory gathers these results for analysis or validation.
' _RecurseImageDirectoryForImagesOnlyAttachToExisting decides page by page whether to attach an
' image to an existing document. Both use _IsPageNumberOutOfSync to flag pages whose predecessors
' are missing, stop between files once IsCancelling is set, and publish a progress event per file.
Imports System.IO
Imports DocuPro = SoldaZa.SoldaZaModule
Imports System.Transactions
Imports Atalasoft.Imaging
Imports Atalasoft.Imaging.Codec
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports System.Drawing.Imaging
Imports MoreLinq
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Events

Partial Public Class DataIntegrationProcessor

#Region "Variable Declarations"

#End Region

#Region "File Name/Folder Name Declarations Images"

#End Region

    ''' <summary>
    ''' Records one image page for a document that exists in the document store. The caller passes
    ''' the listing it already holds for this document number, or Nothing. Because the parameter is
    ''' ByRef, a listing created here replaces the caller's Nothing, so the caller can read its
    ''' PagesOLD and DocumentId right afterwards. Only the first page seen for a document triggers
    ''' the id lookup and a possible line in the output file.
    ''' </summary>
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ComplicatedBusinessLogic)>
    Private Sub _HandleDocumentFromImageFoundInDocumentPro(ByRef results As DataIntegrationWizard.ImageResults, pageNumber As String, documentNumber As String, isValidating As Boolean, ByRef foundExisting As DataIntegrationWizard.DocumentWithPagesListing)
        If foundExisting Is Nothing Then
            foundExisting = New DataIntegrationWizard.DocumentWithPagesListing
            ' The id is fetched once per document, when its listing is created, and is scoped to
            ' the department chosen in the wizard settings.
            foundExisting.DocumentId = _documentDal.Value.GetDocumentIdByNumberAndDepartment(documentNumber, _wizardData.SharedSettings.DepartmentId)
            foundExisting.DocumentNumber = documentNumber
            foundExisting.PagesOLD.Add(pageNumber)
            results.DocumentsFoundInDocumentPro.Add(foundExisting)
            ' The output file is written only for an analysis run against the current processor;
            ' with other choices the listing is just collected.
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.CurrentProcessor AndAlso _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
                Dim fileName = String.Empty
                If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
                    fileName = images_analyze_docs_found_in_document_pro_file_name
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Create Then
                    If isValidating Then
                        fileName = images_create_validate_docs_found_in_document_pro_file_name
                    Else
                        fileName = images_create_docs_found_in_document_pro_file_name
                    End If
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Attach Then
                    If isValidating Then
                        fileName = images_attach_validate_docs_found_in_document_pro_file_name
                    Else
                        fileName = images_attach_docs_found_in_document_pro_file_name
                    End If
                End If
                ' "HH" is the 24-hour clock, so the stamp tells morning from afternoon.
                ' Every call using the same StartTime appends to one file, one
                ' document number per line.
                Dim actualFileNameWithDate As String = String.Format("{0}_{1}.txt", fileName, StartTime.ToString("yyyyMMddHHmmss"))
                Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, actualFileNameWithDate)
                Dim str = New List(Of String)
                str.Add(documentNumber)
                File.AppendAllLines(outputFile, str)
            End If
        Else
            ' SingleOrDefault yields 0 when the page is absent, so comparing with 0 tests
            ' membership. For example, with PagesOLD holding 1 and 2, page "3" gives 0 and is
            ' added, while page "2" gives 2 and is skipped. The guard also keeps repeats out of
            ' the list, which matters because SingleOrDefault throws when a value occurs twice.
            Dim pageDoesNotExist = foundExisting.PagesOLD.SingleOrDefault(Function(page) page = pageNumber) = 0
            If pageDoesNotExist Then
                foundExisting.PagesOLD.Add(pageNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same bookkeeping as the document-store version, but for documents listed in the imported
    ''' data file, which go to DocumentsFoundInDataFile. Unlike that version, the document number is
    ''' appended to an output file on every first sighting, whatever the wizard choices.
    ''' </summary>
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ComplicatedBusinessLogic)>
    Private Sub _HandleDocumentFromImageFoundInDataFile(ByRef results As DataIntegrationWizard.ImageResults, pageNumber As String, documentNumber As String, isValidating As Boolean, ByRef foundExisting As DataIntegrationWizard.DocumentWithPagesListing)
        If foundExisting Is Nothing Then
            foundExisting = New DataIntegrationWizard.DocumentWithPagesListing
            foundExisting.DocumentId = _documentDal.Value.GetDocumentIdByNumberAndDepartment(documentNumber, _wizardData.SharedSettings.DepartmentId)
            foundExisting.DocumentNumber = documentNumber
            foundExisting.PagesOLD.Add(pageNumber)
            results.DocumentsFoundInDataFile.Add(foundExisting)
            Dim fileName = String.Empty
            ' The branches are tested in order, so Analyze takes precedence over everything.
            ' Otherwise Create picks the create names unless the run comes from the data exchange
            ' processor, in which case the attach names apply. For example, data exchange
            ' processor with Create and validation yields the attach-validate name.
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
                fileName = images_analyze_docs_found_in_data_file_file_name_file_name
            ElseIf _wizardData.Step1Choice <> DataIntegrationWizardStep1Choice.DataExchangeProcessor AndAlso _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Create Then
                If isValidating Then
                    fileName = images_create_validate_docs_found_in_data_file_file_name
                Else
                    fileName = images_create_docs_found_in_data_file_file_name
                End If
            ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataExchangeProcessor OrElse _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Attach Then
                If isValidating Then
                    fileName = images_attach_validate_docs_found_in_data_file_file_name
                Else
                    fileName = images_attach_docs_found_in_data_file_file_name
                End If
            End If
            Dim actualFileNameWithDate As String = String.Format("{0}_{1}.txt", fileName, StartTime.ToString("yyyyMMddHHmmss"))
            Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, actualFileNameWithDate)
            Dim str = New List(Of String)
            str.Add(documentNumber)
            ' AppendAllLines creates the file when it does not exist yet, so the first document
            ' sighted in a run starts the file.
            File.AppendAllLines(outputFile, str)
        Else
            Dim pageDoesNotExist = foundExisting.PagesOLD.SingleOrDefault(Function(page) page = pageNumber) = 0
            If pageDoesNotExist Then
                foundExisting.PagesOLD.Add(pageNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tracks a document whose number the document store does not hold. No id lookup is made, and
    ''' the caller passes 0 as the id for these documents. That makes the gap check rely only on
    ''' pages gathered in this run.
    ''' </summary>
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ComplicatedBusinessLogic)>
    Private Sub _HandleDocumentFromImageNotFoundInDocumentPro(ByRef results As DataIntegrationWizard.ImageResults, pageNumber As String, documentNumber As String, ByRef foundDocNotFound As DataIntegrationWizard.DocumentWithPagesListing)
        If foundDocNotFound Is Nothing Then
            foundDocNotFound = New DataIntegrationWizard.DocumentWithPagesListing
            foundDocNotFound.DocumentNumber = documentNumber
            foundDocNotFound.PagesOLD.Add(pageNumber)
            results.DocumentsNotFoundInDocumentPro.Add(foundDocNotFound)
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.CurrentProcessor AndAlso _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
                ' The file name is fixed here rather than chosen from Step2Choice, because this
                ' output is written only for an analysis run.
                Dim actualFileNameWithDate As String = String.Format("images_analyze_docs_not_found_in_document_pro_{0}.txt", StartTime.ToString("yyyyMMddHHmmss"))
                Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, actualFileNameWithDate)
                Dim str = New List(Of String)
                str.Add(documentNumber)
                File.AppendAllLines(outputFile, str)
            End If
        Else
            ' Same membership test as the other handlers: a result of 0 from SingleOrDefault means
            ' the page has not been recorded for this document yet.
            Dim pageDoestNotExist = foundDocNotFound.PagesOLD.SingleOrDefault(Function(page) page = pageNumber) = 0
            If pageDoestNotExist Then
                foundDocNotFound.PagesOLD.Add(pageNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tracks a document whose number is missing from the imported data file. It picks the output
    ''' file name with the same precedence as _HandleDocumentFromImageFoundInDataFile and writes the
    ''' number on the document's first sighting.
    ''' </summary>
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ComplicatedBusinessLogic)>
    Private Sub _HandleDocumentFromImageNotFoundInDataFile(ByRef results As DataIntegrationWizard.ImageResults, pageNumber As String, documentNumber As String, isValidating As Boolean, ByRef foundDocNotFound As DataIntegrationWizard.DocumentWithPagesListing)
        If foundDocNotFound Is Nothing Then
            foundDocNotFound = New DataIntegrationWizard.DocumentWithPagesListing
            foundDocNotFound.DocumentNumber = documentNumber
            foundDocNotFound.PagesOLD.Add(pageNumber)
            results.DocumentsNotFoundInDataFile.Add(foundDocNotFound)
            Dim fileName = String.Empty
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
                fileName = images_analyze_docs_not_found_in_data_file_file_name
            ElseIf _wizardData.Step1Choice <> DataIntegrationWizardStep1Choice.DataExchangeProcessor AndAlso _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Create Then
                If isValidating Then
                    fileName = images_create_validate_docs_not_found_in_data_file_file_name
                Else
                    fileName = images_create_docs_not_found_in_data_file_file_name
                End If
            ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataExchangeProcessor OrElse _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Attach Then
                If isValidating Then
                    fileName = images_attach_validate_docs_not_found_in_data_file_file_name
                Else
                    fileName = images_attach_docs_not_found_in_data_file_file_name
                End If
            End If

            Dim actualFileNameWithDate As String = String.Format("{0}_{1}.txt", fileName, StartTime.ToString("yyyyMMddHHmmss"))
            Dim outputFile = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, actualFileNameWithDate)
            Dim str = New List(Of String)
            str.Add(documentNumber)
            File.AppendAllLines(outputFile, str)
        Else
            Dim pageDoestNotExist = foundDocNotFound.PagesOLD.SingleOrDefault(Function(page) page = pageNumber) = 0
            If pageDoestNotExist Then
                foundDocNotFound.PagesOLD.Add(pageNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks one page against the pages gathered so far for its document. If an earlier page is
    ''' missing, it records the page under that document in nonSequentialPages, creating the
    ''' document's entry on first use. Returns True only when the page was flagged. CInt throws if
    ''' pageNumber is not numeric, and page 1 is never flagged since nothing precedes it.
    ''' </summary>
    Private Function _HandleNonSequentialCheckOLD(pageNumber As String, documentNumber As String, documentId As Integer?, existingPages As List(Of Integer), ByRef nonSequentialPages As List(Of DataIntegrationWizard.NonSequentialPagesListing)) As Boolean
        Dim result As Boolean
        If CInt(pageNumber) > 1 Then
            ' When called from _RecurseImageDirectory, existingPages already includes this page,
            ' because the handler adds it first. Only lower page numbers affect the check.
            If _IsPageNumberOutOfSync(documentId, existingPages, CInt(pageNumber)) Then
                result = True
                Dim foundExisting = nonSequentialPages.SingleOrDefault(Function(item) item.DocumentNumber = documentNumber)

                If foundExisting Is Nothing Then
                    foundExisting = New DataIntegrationWizard.NonSequentialPagesListing
                    foundExisting.DocumentNumber = documentNumber
                    foundExisting.NonSequentialPages.Add(pageNumber)
                    ' True when page 1 is among the gathered pages at the moment the entry is
                    ' created; later pages of the same document do not update it.
                    foundExisting.DocumentCreated = existingPages.Contains(1)
                    nonSequentialPages.Add(foundExisting)
                Else
                    ' Uses the same 0-means-absent test as the image handlers, so each flagged
                    ' page is listed once per document.
                    Dim exists = foundExisting.NonSequentialPages.SingleOrDefault(Function(page) page = pageNumber)
                    If exists = 0 Then
                        foundExisting.NonSequentialPages.Add(pageNumber)
                    End If
                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Marks the page itself through IsNonSequential instead of adding it to a separate listing.
    ''' Distinct keeps a page number that occurs twice in Pages from making the lookup in
    ''' _IsPageNumberOutOfSync throw.
    ''' </summary>
    Private Sub _HandleNonSequentialCheck(ByRef document As DataIntegrationWizard.DocumentWithPagesListing, ByRef page As DataIntegrationWizard.Page)
        Dim newPages = document.Pages.Select(Function(item) item.PageNumber).Distinct().ToList

        If page.PageNumber > 1 Then
            If _IsPageNumberOutOfSync(document.DocumentId, newPages, page.PageNumber) Then
                page.IsNonSequential = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks down from pageNumber, checking that each preceding page is present, and stops at the
    ''' first gap. A predecessor missing from newPages still counts as present when documentId is
    ''' above 0 and the store holds that page; with no id, or an id of 0, only newPages counts.
    ''' Example with documentId 0 and newPages {1, 2, 5}: page 5 looks for 4, gets 0, and returns
    ''' True. With {1, 2, 3}, page 3 finds 2, page 2 finds 1, and the loop reaches 1 and returns
    ''' False.
    ''' </summary>
    Private Function _IsPageNumberOutOfSync(documentId As Integer?, newPages As List(Of Integer), pageNumber As Integer) As Boolean
        Dim result As Boolean
        While pageNumber <> 1
            Dim foundPrevious = newPages.SingleOrDefault(Function(item) item = pageNumber - 1)
            If documentId IsNot Nothing AndAlso documentId.Value > 0 AndAlso foundPrevious = 0 Then
                ' Each predecessor missing from newPages costs one store query, so a long run of
                ' pages held only in the store means one query per page.
                Dim previousPageExistingInDocumentPro = _documentDal.Value.DoesPageExist(documentId.Value, pageNumber - 1)
                result = Not previousPageExistingInDocumentPro
            ElseIf foundPrevious = 0 Then
                result = True
            End If
            ' result is reassigned on each pass, so leaving as soon as it turns True stops a later
            ' predecessor that is present from clearing the gap.
            If result = True Then
                Exit While
            End If
            pageNumber -= 1
        End While

        Return result
    End Function

    ''' <summary>
    ''' Works depth first: each subfolder is processed completely before the files of this folder,
    ''' which are then taken in name order with hidden files skipped. Each TIFF file is turned into
    ''' a document number and page, sorted into the found or not-found listings for the current
    ''' processor or the data file, and checked for page gaps. Every file, TIFF or not, still passes
    ''' through the source-file and file-type bookkeeping and raises a progress event.
    ''' </summary>
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ComplicatedBusinessLogic)>
    Private Sub _RecurseImageDirectory(directoryToProcess As String,
                                      isValidating As Boolean,
                                      results As DataIntegrationWizard.ImageResults,
                                      Optional dataResults As DataIntegrationWorkerReadFileResults = Nothing)
        Dim di = New DirectoryInfo(directoryToProcess)
        Dim documentNumber As String = String.Empty
        Dim dataFileDoesNotContainImage As Boolean
        Dim pageNumber = String.Empty
        Dim currentDocumentInDocumentPro As Boolean
        ' existingPages and documentId are declared once per folder, not per file, so a file that
        ' does not set them carries over the values left by the previous file in this folder.
        Dim existingPages As List(Of Integer) = Nothing
        Dim documentId As Integer? = Nothing
        ' Cancellation is checked before descending and again before each file, so a cancel takes
        ' effect between files.
        If IsCancelling = False Then

            For Each diChild As DirectoryInfo In di.GetDirectories()
                _RecurseImageDirectory(diChild.FullName, isValidating, results, dataResults)
            Next

            Dim fiList As List(Of FileInfo) = di.GetFiles.Where(Function([file]) Not [file].Attributes.HasFlag(FileAttributes.Hidden)).ToList()

            For Each file As FileInfo In fiList.OrderBy(Function(f) f.Name).ToList()
                If IsCancelling Then
                    Exit For
                End If

                ' Looked up before _SetSourceAndCheckForDuplicateSourceFile runs, so that call
                ' receives the entry as it stood beforehand. SingleOrDefault throws if the
                ' listing holds this name twice.
                Dim documentMissingFromDataFile As StringValueComboBoxItem = results.SourceFilesListing.SingleOrDefault(Function(item) item.DisplayText = file.Name)

                _SetSourceAndCheckForDuplicateSourceFile(results, file, documentMissingFromDataFile)

                _SetFileType(results, file)

                If file.Extension.ToLower().Contains("tif") Then
                    ' The document and page bookkeeping runs only when this returns True. The code
                    ' below reads pageNumber and documentNumber after this call, so it depends on
                    ' the values the call leaves in them.
                    dataFileDoesNotContainImage = _CheckInvalidFileNameFormatAndSetDocument(results, file, pageNumber, documentNumber)

                    If dataFileDoesNotContainImage Then
                        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.CurrentProcessor Then
                            ' Both listings are looked up before DoesDocumentExist decides which
                            ' one applies. The chosen handler therefore receives its existing
                            ' entry, or Nothing, and creates an entry when needed.
                            Dim foundExisting As DataIntegrationWizard.DocumentWithPagesListing = results.DocumentsFoundInDocumentPro.SingleOrDefault(Function(source) source.DocumentNumber = documentNumber)
                            Dim foundDocNotFound As DataIntegrationWizard.DocumentWithPagesListing = results.DocumentsNotFoundInDocumentPro.SingleOrDefault(Function(item) item.DocumentNumber = documentNumber)
                            currentDocumentInDocumentPro = _documentDal.Value.DoesDocumentExist(documentNumber, _wizardData.SharedSettings.DepartmentId)
                            If currentDocumentInDocumentPro Then
                                _HandleDocumentFromImageFoundInDocumentPro(results, pageNumber, documentNumber, isValidating, foundExisting)
                                ' foundExisting is set at this point because the handler takes it
                                ' ByRef and assigns a new listing when it was Nothing.
                                existingPages = foundExisting.PagesOLD
                                documentId = foundExisting.DocumentId
                            Else
                                _HandleDocumentFromImageNotFoundInDocumentPro(results, pageNumber, documentNumber, foundDocNotFound)
                                existingPages = foundDocNotFound.PagesOLD
                                ' An id of 0 makes the gap check skip the store and count only
                                ' pages gathered in this run.
                                documentId = 0
                            End If
                        ElseIf _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataExchangeProcessor Then
                            ' Without dataResults, nothing is recorded for this file in the data
                            ' exchange branch, and existingPages keeps its earlier value.
                            If dataResults IsNot Nothing Then
                                ' SingleOrDefault throws if the data file lists the same document
                                ' number twice.
                                Dim foundData As DataIntegrationWizardDocument = dataResults.Documents.SingleOrDefault(Function(item) item.DocumentNumber = documentNumber)
                                Dim foundExisting As DataIntegrationWizard.DocumentWithPagesListing
                                If foundData Is Nothing Then
                                    Dim foundDocNotFound As DataIntegrationWizard.DocumentWithPagesListing = results.DocumentsNotFoundInDataFile.SingleOrDefault(Function(item) item.DocumentNumber = documentNumber)

                                    _HandleDocumentFromImageNotFoundInDataFile(results, pageNumber, documentNumber, isValidating, foundDocNotFound)

                                    existingPages = foundDocNotFound.PagesOLD
                                Else
                                    foundExisting = results.DocumentsFoundInDataFile.SingleOrDefault(Function(item) item.DocumentNumber = documentNumber)
                                    _HandleDocumentFromImageFoundInDataFile(results, pageNumber, documentNumber, isValidating, foundExisting)

                                    existingPages = foundExisting.PagesOLD
                                End If
                            End If
                        End If

                        ' Runs after the handler, so the current page is already in existingPages.
                        ' Nothing in this loop changes Step1Choice, so in the data exchange branch
                        ' documentId stays Nothing and only pages gathered in this run decide a
                        ' gap.
                        _HandleNonSequentialCheckOLD(pageNumber, documentNumber, documentId, existingPages, results.NonSequentialPages)
                    End If

                    ' Details are recorded for every TIFF file, including ones that skipped the
                    ' document bookkeeping above.
                    _SetTifFileDetails(results, file)
                End If

                ' One progress event per file with a payload of 0, whatever the file type.
                DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerReportedProgress)().Publish(0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Folder walk for attaching images to existing documents. Files in this folder come first, in
    ''' name order, and subfolders follow, the reverse of _RecurseImageDirectory. For each TIFF, the
    ''' helpers fill a shared listing and page, check the document against the store and, when
    ''' given, the data file, mark page gaps, and decide whether the page should be added. The image
    ''' is attached only outside validation and only when the listing has a document id.
    ''' </summary>
    <ExcludeFromCodeCoverageAttribute(ExcludeFromCodeCoverageReasons.ComplicatedBusinessLogic)>
    Private Sub _RecurseImageDirectoryForImagesOnlyAttachToExisting(imagesFolder As String,
                                                                    validationOnly As Boolean,
                                                                    Optional ByRef dataResults As DataIntegrationWorkerReadFileResults = Nothing)
        ' One listing and one page object are made per call and reused for every file in this
        ' folder, so whatever the helpers leave in them carries over to the next file. Each
        ' subfolder starts with fresh ones.
        Dim detail As New DataIntegrationWizard.DocumentWithPagesListing
        Dim page As New DataIntegrationWizard.Page

        Dim addImage As Boolean

        Dim diParent = New DirectoryInfo(imagesFolder)
        ' The "*.tif*" pattern picks up both .tif and .tiff files before hidden ones are dropped.
        Dim fiList As List(Of FileInfo) = diParent.GetFiles("*.tif*").Where(Function([file]) Not [file].Attributes.HasFlag(FileAttributes.Hidden)).ToList()

        For Each file As FileInfo In fiList.OrderBy(Function(f) f.Name).ToList()
            addImage = True

            If IsCancelling Then
                Exit For
            End If

            If file.Extension.ToLower().Contains("tif") Then
                addImage = _InitializeCurrentDocumentAndPage(file,
                                                             page,
                                                             detail)
            End If

            If addImage Then
                _HandleDocumentProExistenceCheck(detail, page)

                If dataResults IsNot Nothing Then
                    _HandleDataFileExistenceCheck(detail, page, dataResults)
                End If

                ' Runs after the existence checks, so the gap check can use whatever document id
                ' those checks leave on the listing and count store pages for existing documents.
                _HandleNonSequentialCheck(detail, page)

                _DeterminIfImageShouldBeAddedToDocumentPro(page,
                                                           detail,
                                                           validationOnly)

                ' Validation runs go through every check but never write. A page is attached only
                ' when it was approved for adding and the listing carries a document id.
                If validationOnly = False AndAlso
                   page.AddToDocumentPro = True Then
                    If detail.DocumentId.HasValue Then
                        _AddNewImage(file,
                                     detail.DocumentId.Value,
                                     page.PageNumber,
                                     detail.DateRecorded)

                    End If
                End If
            End If

            DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerReportedProgress)().Publish(0)
        Next

        ' Once cancelled, subfolders are skipped entirely; the file loop above has already stopped
        ' at the next file.
        If Not IsCancelling Then
            For Each diChild As DirectoryInfo In diParent.GetDirectories()
                _RecurseImageDirectoryForImagesOnlyAttachToExisting(diChild.FullName, validationOnly, dataResults)
            Next
        End If
    End Sub
End Class
