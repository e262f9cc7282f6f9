#Region "Imports Statements"

Imports System.IO
Imports DocuProCommon
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Events
Imports DocuProCommon.Extensions
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.DataIntegrationWizard
Imports SoldaZa.DAL

#End Region

Partial Public Class DataIntegrationProcessor

#Region "Private Methods"

#Region "Other Methods"

    ''' <summary>
    ''' Applies one data row. On the first row for a document number it builds and saves the
    ''' document (create or update), or deletes the matched document (legals mode). On later rows it
    ''' only adds the parties, legals and images not already on the document.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ImpossibleReachError)>
    Private Sub _ProcessDocumentAndDataFromDataFile(ByVal currentLine As String,
                                                    ByVal results As DataIntegrationWorkerReadFileResults,
                                                    ByVal documentAlreadyProcessed As Boolean)

        Dim delimiter As String = _wizardData.SharedSettings.DataFileDelimiter
        ' A setting of "vbtab", in any letter case, stands for the tab character.
        If delimiter.Equals("vbtab", StringComparison.OrdinalIgnoreCase) Then
            delimiter = vbTab
        End If

        ' VB converts the String delimiter to a Char for Split, so only its first character is
        ' used as the separator.
        Dim lineParts As String() = currentLine.Split(delimiter)
        Dim documentNumberMappedField As DataIntegrationWizardMappedField

        ' SingleOrDefault throws if more than one mapped field targets DocumentNumber. With none,
        ' the row is skipped.
        documentNumberMappedField = _wizardData.MappedFieldSettings.MappedFields.SingleOrDefault(Function(item) item.MappedDocumentProField IsNot Nothing AndAlso item.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.DocumentNumber)

        If documentNumberMappedField Is Nothing Then
            Exit Sub
        End If

        ' A row with fewer than FieldIndex + 1 fields throws IndexOutOfRangeException here.
        Dim documentNumber As String = lineParts(documentNumberMappedField.FieldIndex).Trim()
        Dim document As New DocumentEntity()
        Dim dataOnlyLegal As DataIntegrationWizard.Legal = Nothing
        Dim grantorEntity As PartyEntity = Nothing
        Dim granteeEntity As PartyEntity = Nothing
        Dim imageEntity As ImageEntity = Nothing
        Dim docInstrumentEntity As DocumentInstrumentEntity = New DocumentInstrumentEntity()
        Dim documentId As Integer

        ' _ReadDataFile adds each number once, before this call, so at most one entry matches.
        Dim documentInfo = results.Documents.SingleOrDefault(Function(item) item.DocumentNumber.Equals(documentNumber))
        If Not documentAlreadyProcessed AndAlso _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocument Then
            'Document Level Properties
            document.DocumentNumber = documentNumber
            document.DateRecorded = _wizardData.SharedSettings.DefaultRecordDate
            document.DepartmentId = _wizardData.SharedSettings.DepartmentId
            document.DocumentDate = Now
            ' The number is left-padded with zeros to 20 characters; for example, "1234" becomes
            ' sixteen zeros followed by "1234". Numbers of 20 characters or more are unchanged.
            document.DocumentNumberPadded = document.DocumentNumber.PadLeft(20, "0")
            document.ReturnToSelectionName = String.Empty
            document.ReceivedFrom = String.Empty
            document.ReturnTo = String.Empty
            document.ReturnAddressLine1 = String.Empty
            document.ReturnAddressLine2 = String.Empty
            document.ReturnCity = String.Empty
            document.ReturnState = String.Empty
            document.ReturnZip = String.Empty
            document.Notes = _wizardData.SharedSettings.Notes
            document.UCCDescription = String.Empty
            document.ReleasedBy = String.Empty
            document.FileNumber = String.Empty
            document.CreateDateTime = Now
            document.CreatorId = 1
            document.LastModifiedDateTime = Now
            document.LastModificationId = 1
            document.PrintReturnLabel = True
            document.IsERecorded = False
            document.EVendorId = 0
            document.InternalNotes = String.Empty
            document.Source = "PAPER"
            document.ReturnMethod = String.Empty
            document.ReceiptId = 0
            document.Pages = 0

            'Document Level Referenced Entities
            document.Images = New List(Of ImageEntity)()
            document.Legals = New List(Of LegalEntity)()
            document.DocumentInstruments = New List(Of DocumentInstrumentEntity)()
            document.Parties = New List(Of PartyEntity)()

            ' A created document gets exactly one instrument, marked primary, with empty Book,
            ' Page and VolCert unless _IterateMappedFields fills them from mapped fields.
            docInstrumentEntity.InstrumentId = _wizardData.SharedSettings.InstrumentId
            docInstrumentEntity.Book = String.Empty
            docInstrumentEntity.Page = String.Empty
            docInstrumentEntity.VolCert = String.Empty
            docInstrumentEntity.IsPrimary = True

        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocument OrElse documentAlreadyProcessed Then 'Otherwise if the chose the update path.
            ' documentId stays 0 when the number is not found in the department, leaving document
            ' blank. _ReadDataFile takes this path only for numbers that exist.
            documentId = CInt(_documentDal.Value.GetDocumentIdByNumberAndDepartment(documentNumber, _wizardData.SharedSettings.DepartmentId))
            If documentId > 0 Then
                document = _documentDal.Value.GetDocumentEntity(documentId, True, True, True, True)
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals Then
            ' The legals path starts from a blank entity. Its number, Book, Page and VolCert come
            ' from the mapped fields, and its id from the lookup below.
            document = New DocumentEntity()
        End If

        'Now Iterate through all of the mapped fields and populate the document and child entities.
        Dim logos As String = _IterateMappedFields(lineParts, document, docInstrumentEntity, dataOnlyLegal, _
                                                   grantorEntity, granteeEntity, imageEntity, _
                                                   results, False)

        ' Without a mapped document number no lookup happens, DocumentId stays 0, and nothing is
        ' deleted.
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals AndAlso Not String.IsNullOrWhiteSpace(document.DocumentNumber) Then
            Dim criteria As New DataIntegrationWizardDocumentCriteria()
            criteria.DepartmentId = _wizardData.SharedSettings.DepartmentId
            criteria.DocumentNumber = document.DocumentNumber
            criteria.Book = docInstrumentEntity.Book
            criteria.VolCert = docInstrumentEntity.VolCert
            criteria.Page = docInstrumentEntity.Page

            ' If an existing document(s) are associated we will only return the first matching document id.
            document.DocumentId = _documentDal.Value.GetDocumentIdForDataIntegrationWizard(criteria)

        End If

        'Determine if we are altering or creating a document in the system.
        If Not documentAlreadyProcessed Then

            ' This block runs only for the first row of a document number; later rows fall to the
            ' Else branch below and add only what is missing. The event log built here is passed
            ' to the insert only in the create and update paths, while the legals path logs its
            ' own deletion.
            Dim docEventLogArgs As New EventLogEntity()
            docEventLogArgs.Title = If(_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocument, "Document Created", "Document Updated")
            docEventLogArgs.UserId = 1
            docEventLogArgs.EventDateTime = Now
            docEventLogArgs.Details = If(_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocument, _
                                            String.Format("Document {0} was created via DIW utility.", documentNumber), _
                                            String.Format("Document {0} was modified via DIW utility.", documentNumber))
            docEventLogArgs.ItemType = 2
            docEventLogArgs.Workstation = _GetMachineName()

            ' Document Deletion Section
            If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals Then
                If documentInfo IsNot Nothing AndAlso document.DocumentId > 0 Then

                    documentInfo.WasFoundInSystemOrSource = True
                    documentInfo.DocumentNumber = document.DocumentNumber 'For now we are only storing the first found document id in the system so update the docnumber just in case something went through the underscore logic.
                    documentInfo.IsAssociatedWithPrintQueue = _documentDal.Value.IsDocumentInPublicPrintQueue(document.DocumentId)
                    documentInfo.IsAssociatedWithReceipt = _documentDal.Value.IsDocumentAssociatedWithReceipt(document.DocumentId)

                    ' Documents tied to a receipt or in the public print queue are left untouched,
                    ' images included. The two flags above record why.
                    If documentInfo.IsAssociatedWithReceipt = False AndAlso documentInfo.IsAssociatedWithPrintQueue = False Then
                        'Delete Images first
                        Dim aImages As List(Of ImageEntity) = _documentDal.Value.GetImagesForDocument(document.DocumentId)
                        ' This is the image's position in the list, starting at 0. It is used only
                        ' to label images without a file name, so the first such one is logged as
                        ' "Unnamed Image 0".
                        Dim imagePageNumber As Integer = 0
                        ' Image files are removed from disk before the database delete below. A
                        ' failed file delete is only recorded in ImagesErrorWhileDeleting and does
                        ' not stop the database delete.
                        For Each aImage As ImageEntity In aImages

                            Dim imageToLog As String = If(String.IsNullOrWhiteSpace(aImage.Filename), String.Format("Unnamed Image {0}", imagePageNumber), aImage.Filename)
                            documentInfo.ImagesDeletedFromDatabase.Add(imageToLog)
                            If Not String.IsNullOrWhiteSpace(aImage.Filename) Then
                                Dim fileFullPath As String = Path.Combine(ResourcePath, "Images", aImage.RelativePath, aImage.Filename)
                                If File.Exists(fileFullPath) Then
                                    documentInfo.ImagesFoundOnDisk.Add(imageToLog)
                                    Try
                                        File.Delete(fileFullPath)
                                        documentInfo.ImagesDeletedFromDisk.Add(imageToLog)
                                    Catch ex As Exception
                                        documentInfo.ImagesErrorWhileDeleting.Add(imageToLog)
                                    End Try
                                Else
                                    documentInfo.ImagesNotFoundOnDisk.Add(imageToLog)
                                End If
                            Else
                                documentInfo.ImagesNotFoundOnDisk.Add(imageToLog)
                            End If
                            imagePageNumber += 1
                        Next

                        ' Update for log purposes.
                        Dim primaryInstrument As DocumentInstrumentEntity = _documentDal.Value.GetPrimaryDocumentInstrumentEntity(document.DocumentId, True)
                        Dim primaryInstrumentName As String = If(primaryInstrument IsNot Nothing, primaryInstrument.InstrumentEntity.Name, String.Empty)
                        ' WasOrWillBeDeleted and the event log are set only when the delete
                        ' reports success. If it fails, the document's rows remain, but the files
                        ' removed above stay removed.
                        Dim deleteSuccess As Boolean = _documentDal.Value.DeleteDocumentEntityWithRelatedEntities(document)
                        If deleteSuccess Then
                            documentInfo.WasOrWillBeDeleted = True

                            ' Add Event Log
                            Dim docDeleteEventLogArgs As New EventLogArgs()
                            docDeleteEventLogArgs.Title = "Document Deleted"
                            docDeleteEventLogArgs.UserId = 1
                            docDeleteEventLogArgs.Details = String.Format("Document {0} [{1}] was deleted via Data Integration Wizard utility", document.DocumentNumber, primaryInstrumentName)
                            docDeleteEventLogArgs.ItemType = ItemTypes.Document
                            docDeleteEventLogArgs.ItemId = document.DocumentId
                            docDeleteEventLogArgs.Workstation = Environment.MachineName

                            _utilitiesDal.Value.AddEventLog(docDeleteEventLogArgs)

                        End If

                    End If ' Do not process a document that either has a print queue or is associated to a receipt.
                End If ' Do not process a document not found in SQL.
            Else
                'Grabs appropriate data that has been added to the document object via _IterateMappedFields() method call to add to the POCO and document entity properties.
                If dataOnlyLegal IsNot Nothing Then
                    document.Legals.AddRange(_ConvertLegalToEntities(dataOnlyLegal))
                End If

                If grantorEntity IsNot Nothing Then
                    document.Parties.Add(grantorEntity)
                End If

                If granteeEntity IsNot Nothing Then
                    document.Parties.Add(granteeEntity)
                End If

                ' logos is treated as the matched image's file path; an empty value means no image
                ' is attached for the row.
                If Not String.IsNullOrWhiteSpace(logos) AndAlso _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                    documentInfo.HasMappedImages = True
                End If

                'We determined that an image was found for the record we are processing so we will update the image entity in the properties.
                If imageEntity IsNot Nothing Then

                    If Not String.IsNullOrWhiteSpace(logos) Then

                        'Image Entity Updates
                        Dim imageFileInfo As New FileInfo(logos)
                        imageEntity.Filename = imageFileInfo.Name
                        imageEntity.ImageTypeId = 1
                        imageEntity.PageNumber = 1
                        imageEntity.LastModified = Now
                        ' The path is DepartmentName\year\abbreviated month name\day, with the day
                        ' not zero-padded; for example, day 5 of month 3 gives ...\Mar\5 under an
                        ' English culture. DateRecorded must have a value here or .Value throws.
                        ' The copy below places the file under ResourcePath at this same relative
                        ' path.
                        imageEntity.RelativePath = Path.Combine(DepartmentName, document.DateRecorded.Value.Year.ToString(), MonthName(document.DateRecorded.Value.Month, True), document.DateRecorded.Value.Day.ToString())

                        'Add the prepared image entity to the document object.
                        document.Images.Add(imageEntity)
                        ' Only one image is attached on this path, always as page 1.
                        document.Pages = 1
                        ' possible exception source 
                        If documentInfo IsNot Nothing Then
                            documentInfo.Images.Add(imageEntity.PageNumber.Value)
                        End If

                    End If ' Only true if an existing image was found on disk for the row being processed.

                End If

                If documentInfo IsNot Nothing Then
                    documentInfo.WasOrWillBeAdded = True
                End If

                'Assign the newly created document instrument entity (within the property setup from the newing of the doc entity) from _IterateMappedFields() method to the document entity property.
                If document.DocumentInstruments Is Nothing Then
                    document.DocumentInstruments = New List(Of DocumentInstrumentEntity)()
                End If
                ' In the update path the loaded document keeps its existing instruments, and this
                ' one is appended.
                document.DocumentInstruments.Add(docInstrumentEntity)

                'Insert the document into the SQL database.
                _documentDal.Value.AddDocumentEntityWithRelatedEntities(document, docEventLogArgs)

                'This section will move the image onto disk IF on the first pass of this method a image for the doc / page number was found and the files exists on disk 
                'The files name has NOT been altered so we are copying the logos which contains the full file path and file info variables will contain the actual file name.
                If imageEntity IsNot Nothing AndAlso imageEntity.DocumentId > 0 Then

                    ' The copy runs after the insert because the DocumentId and ImageId checked
                    ' here are assigned by it. Without an ImageId the file is not copied.
                    If File.Exists(logos) Then

                        Dim imageFileInfo As New FileInfo(logos)

                        If imageEntity.ImageId > 0 Then

                            ' "images" here and "Images" in the delete path resolve to the same
                            ' folder on Windows' case-insensitive file system.
                            Dim newPath = Path.Combine(ResourcePath, "images", imageEntity.RelativePath)

                            If Not Directory.Exists(newPath) Then
                                Directory.CreateDirectory(newPath)
                            End If
                            ' The source file is copied, not moved. A file with the same name in
                            ' the target folder is overwritten.
                            File.Copy(imageFileInfo.FullName, Path.Combine(newPath, imageFileInfo.Name), True)

                        End If
                    End If
                End If
            End If
        Else

            'Checks if the party is already on the docuemnt
            If _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals _
            AndAlso (grantorEntity IsNot Nothing OrElse granteeEntity IsNot Nothing) Then

                Dim partyDal As New PartyDal(_connectionString)

                'Grantor
                If grantorEntity IsNot Nothing Then

                    'If Grantor not already on document
                    'then add party and assign to document
                    Dim existingParty As PartyEntity
                    ' Parties are matched on PartyName. SingleOrDefault throws if the document
                    ' already has two parties with that number.
                    existingParty = document.Parties.SingleOrDefault(Function(item) item.PartyName.Equals(grantorEntity.PartyName))
                    If existingParty Is Nothing Then
                        grantorEntity.DocumentId = documentId
                        partyDal.AddPartyEntity(grantorEntity)
                    End If

                End If

                'Grantee
                If granteeEntity IsNot Nothing Then

                    'If Grantee not already on document
                    'then add party and assign to document
                    Dim existingParty As PartyEntity
                    existingParty = document.Parties.SingleOrDefault(Function(item) item.PartyName.Equals(granteeEntity.PartyName))
                    If existingParty Is Nothing Then
                        granteeEntity.DocumentId = documentId
                        partyDal.AddPartyEntity(granteeEntity)
                    End If

                End If

            End If

            'Checks if the Legal is already associated to the document
            If dataOnlyLegal IsNot Nothing AndAlso _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals Then

                dataOnlyLegal.DocumentId = documentId
                Dim legalEntities As List(Of LegalEntity) = _ConvertLegalToEntities(dataOnlyLegal)
                For Each legal In legalEntities

                    Dim existingLegal As LegalEntity
                    ' Legals are matched on the exact LegalDescription text.
                    existingLegal = document.Legals.SingleOrDefault(Function(item) item.LegalDescription.Equals(legal.LegalDescription))

                    'If the legal is not already on the document, then add the legal
                    If existingLegal Is Nothing Then
                        Dim legalDal As New LegalsDal(_connectionString)
                        legal.DocumentId = document.DocumentId
                        legalDal.AddLegalEntities(New List(Of LegalEntity) From {legal})
                    End If

                Next

            End If

            If imageEntity IsNot Nothing AndAlso _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals Then

                'Checks if the image is already associated on the document
                Dim existingImage As ImageEntity
                ' Images are matched on Filename. A new image is added only when the source file
                ' exists.
                existingImage = document.Images.SingleOrDefault(Function(item) item.Filename.Equals(imageEntity.Filename))

                'If the image is not already on the document, then add the image
                If existingImage Is Nothing AndAlso Not String.IsNullOrWhiteSpace(logos) AndAlso File.Exists(logos) Then
                    Dim newImageFileInfo As New FileInfo(logos)
                    ' PageNumber and DateRecorded must have values or .Value throws.
                    _AddNewImage(newImageFileInfo, document.DocumentId, imageEntity.PageNumber.Value, document.DateRecorded.Value)
                    If documentInfo IsNot Nothing Then
                        documentInfo.Images.Add(imageEntity.PageNumber.Value)
                    End If
                End If

            End If

        End If
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdPartyDependency)>
    Private Function _ReadDataFile(ByVal isValidating As Boolean) As DataIntegrationWorkerReadFileResults

        Dim results As New DataIntegrationWorkerReadFileResults()
        'Reads the data file
        Dim currentLineCount As Integer
        ' File.ReadLines streams the file and keeps it open for the whole loop; lines are read one
        ' at a time rather than loaded all at once.
        Dim aDataFile As IEnumerable(Of String) = File.ReadLines(_wizardData.SharedSettings.DataFile)
        For Each line As String In aDataFile

            ' Cancelling stops before the next line and returns the results gathered so far.
            If IsCancelling Then
                Exit For
            End If

            'Checks if the line has already been processed
            _CheckForDuplicateLine(results, line)
            Dim delimiter As String = _wizardData.SharedSettings.DataFileDelimiter
            If delimiter.Equals("vbtab", StringComparison.OrdinalIgnoreCase) Then
                delimiter = vbTab
            End If

            Dim lineParts As String() = line.Split(delimiter)

            'Skips the header if the file has headers
            If _wizardData.SharedSettings.DataFileHasHeaders = False OrElse currentLineCount > 0 Then

                Dim documentNumberMappedField As DataIntegrationWizardMappedField
                documentNumberMappedField = _wizardData.MappedFieldSettings.MappedFields.SingleOrDefault(Function(item) item.MappedDocumentProField IsNot Nothing AndAlso item.MappedDocumentProField.Field = DataIntegrationWizardDocumentProFields.DocumentNumber)

                If documentNumberMappedField IsNot Nothing Then

                    Dim documentNumber As String = lineParts(documentNumberMappedField.FieldIndex).Trim()

                    'Checks if the document has already been processed
                    Dim isProcessed As Boolean = results.Documents.Any(Function(item) item.DocumentNumber.Equals(documentNumber))
                    Dim existsInDocumentPro As Boolean = False

                    ' Update Existing Document and update Existing Document Legals are not interchangeable data integration operations.
                    If (_wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals) Then

                        'Finds out if the document exists in DocumentPro
                        Dim documentId As Long = _documentDal.Value.GetDocumentIdByNumberAndDepartment(documentNumber, _wizardData.SharedSettings.DepartmentId)
                        existsInDocumentPro = (documentId > 0)

                    End If

                    'Only adds the document to the list once
                    If Not isProcessed Then

                        results.Documents.Add(New DataIntegrationWizardDocument(documentNumber, existsInDocumentPro))

                        ' Each distinct number is appended once to the list file for its outcome,
                        ' and AppendAllLines creates the file on first use. Legals and attach modes write no
                        ' list here.
                        If Not _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals AndAlso _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.Attach Then

                            Dim outputFileName As String = _SetDataOutputFileName(existsInDocumentPro, isValidating)
                            Dim fileName As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, outputFileName)
                            File.AppendAllLines(fileName, New List(Of String) From {documentNumber})

                        End If
                    End If

                    ' ValidateData runs both field validation and analysis, whatever isValidating
                    ' is.
                    If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.ValidateData Then
                        _ValidateDataFieldValues(results, lineParts, documentNumber)
                        _AnalyzeOrValidateData(results, lineParts, documentNumber, isValidating, isProcessed)
                    Else
                        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocument AndAlso Not isValidating Then
                            ' The document number is looked up again on every row, so once the
                            ' first row has inserted a new document, later rows see it as
                            ' existing. The WasOrWillBeAdded check keeps those rows going into
                            ' _ProcessDocumentAndDataFromDataFile as additions. A document that
                            ' was already in the system before the run is never altered in create
                            ' mode.
                            If Not existsInDocumentPro OrElse (existsInDocumentPro AndAlso results.Documents.Any(Function(item) item.DocumentNumber.Equals(documentNumber) AndAlso item.WasOrWillBeAdded)) Then
                                'If the document does not exist in DocumentPro(!documentId) we will process the document otherwise do not only upon first encounter of the record.
                                _ProcessDocumentAndDataFromDataFile(line, results, isProcessed)
                            Else
                                'Only analyzing and validating doc numbers with images on consecutive lines when running on this step.
                                If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                                    _AnalyzeOrValidateData(results, lineParts, documentNumber, isValidating, isProcessed)
                                End If
                            End If
                        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocument AndAlso existsInDocumentPro AndAlso Not isValidating Then
                            _ProcessDocumentAndDataFromDataFile(line, results, isProcessed)
                        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals AndAlso Not isValidating Then
                            _ProcessDocumentAndDataFromDataFile(line, results, isProcessed)
                        ElseIf isValidating Then
                            _AnalyzeOrValidateData(results, lineParts, documentNumber, isValidating, isProcessed)
                        End If
                    End If
                End If

                'Increases the records processed count.
                results.RecordCount += 1

                'Reports the progress
                DocuProCommonModule.DocuProEventAggregator.GetEvent(Of BackgroundWorkerReportedProgress)().Publish(results.RecordCount)

            End If

            currentLineCount += 1

        Next

        Return results

    End Function

    ''' <summary>
    ''' Dry run of one row. It fills documentInfo with what processing would do, including the
    ''' deletions and image removals of legals mode, but itself deletes nothing from the database or
    ''' disk.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ComplexBusinessLogic)>
    Private Sub _AnalyzeOrValidateData(ByRef results As DataIntegrationWorkerReadFileResults, _
                                       ByVal lineParts As String(), _
                                       ByVal documentNumber As String, _
                                       ByVal isValidating As Boolean, _
                                       ByVal documentAlreadyProcessed As Boolean)

        'Assumption: When data and images is selected and the user chooses to analyze the disabled test images are enabled.
        Dim document As New DocumentEntity()
        Dim grantorEntity As PartyEntity = Nothing
        Dim granteeEntity As PartyEntity = Nothing
        Dim imageEntity As ImageEntity = Nothing
        Dim docInstrumentEntity As DocumentInstrumentEntity = New DocumentInstrumentEntity()
        Dim dataOnlyLegal As DataIntegrationWizard.Legal = Nothing

        Dim logos As String = _IterateMappedFields(lineParts, document, docInstrumentEntity, dataOnlyLegal, _
                                        granteeEntity, grantorEntity, imageEntity, _
                                        results, isValidating)

        'POCO
        Dim documentInfo = results.Documents.SingleOrDefault(Function(item) item.DocumentNumber.Equals(documentNumber))

        ' Only the first row of a document is checked, matching the processing path, which deletes
        ' on the first row only.
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals AndAlso Not documentAlreadyProcessed Then
            Dim criteria As New DataIntegrationWizardDocumentCriteria()
            criteria.DepartmentId = _wizardData.SharedSettings.DepartmentId
            criteria.DocumentNumber = document.DocumentNumber
            criteria.Book = docInstrumentEntity.Book
            criteria.VolCert = docInstrumentEntity.VolCert
            criteria.Page = docInstrumentEntity.Page

            document.DocumentId = _documentDal.Value.GetDocumentIdForDataIntegrationWizard(criteria)
            If document.DocumentId > 0 Then
                ' documentInfo is present because _ReadDataFile adds the number before calling
                ' here.
                documentInfo.WasFoundInSystemOrSource = True

                ' Analyze Mode: In order to accurately process this document when in update data and legal field updates only mode.
                documentInfo.IsAssociatedWithPrintQueue = _documentDal.Value.IsDocumentInPublicPrintQueue(document.DocumentId)
                documentInfo.IsAssociatedWithReceipt = _documentDal.Value.IsDocumentAssociatedWithReceipt(document.DocumentId)

                If documentInfo.IsAssociatedWithReceipt = False AndAlso documentInfo.IsAssociatedWithPrintQueue = False Then

                    ' Analyze mode is cool if we find an match on all three criteria we know positively that one of the document(s) we have found will be deleted.
                    documentInfo.WasOrWillBeDeleted = True

                    ' This is actually a business rule that states if we are deleting a document we are deleting relevant physical images and database records.
                    ' this will help save space when these images get turned over.
                    Dim aImages As List(Of ImageEntity) = _documentDal.Value.GetImagesForDocument(document.DocumentId)
                    Dim imagePageNumber As Integer = 0
                    For Each aImage As ImageEntity In aImages

                        Dim imageToLog As String = If(String.IsNullOrWhiteSpace(aImage.Filename), String.Format("Unnamed Image {0}", imagePageNumber), aImage.Filename)
                        documentInfo.ImagesDeletedFromDatabase.Add(imageToLog)
                        If Not String.IsNullOrWhiteSpace(aImage.Filename) Then
                            Dim fileFullPath As String = Path.Combine(ResourcePath, "Images", aImage.RelativePath, aImage.Filename)
                            If File.Exists(fileFullPath) Then
                                documentInfo.ImagesFoundOnDisk.Add(imageToLog)
                                ' Every existing file is counted as deleted from disk. The real
                                ' run reports a file under ImagesErrorWhileDeleting only when its
                                ' delete throws.
                                documentInfo.ImagesDeletedFromDisk.Add(imageToLog)
                            Else
                                documentInfo.ImagesNotFoundOnDisk.Add(imageToLog)
                            End If
                        Else
                            documentInfo.ImagesNotFoundOnDisk.Add(imageToLog)
                        End If
                        imagePageNumber += 1
                    Next

                End If ' Do not process a document that either has a print queue or is associated to a receipt.
            End If ' Do not process a document not found in SQL.
        End If

        'We determined that an image was found for the record we are processing so we will update the image entity in the properties.
        If _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.UpdateExistingDocumentsLegals AndAlso Not String.IsNullOrWhiteSpace(logos) AndAlso documentInfo IsNot Nothing Then
            documentInfo.HasMappedImages = True
            If imageEntity IsNot Nothing Then
                ' Page numbers are deduplicated here; the processing path adds them without this
                ' check.
                If Not documentInfo.Images.Contains(imageEntity.PageNumber.Value) Then
                    documentInfo.Images.Add(imageEntity.PageNumber.Value)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Picks the list file for a document's outcome. ValidateData uses the analyze names whatever
    ''' isValidating is. Legals mode and any other choice get String.Empty.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ComplexBusinessLogic)>
    Private Function _SetDataOutputFileName(existsInDocumentPro As Boolean, isValidating As Boolean) As String

        Dim outputFileName As String = String.Empty

        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.ValidateData Then

            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then

                ' StartTime is fixed for the run, so all rows with the same outcome share one
                ' file.
                outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_and_images_analyze_docs_found_file_name, data_and_images_validate_docs_not_found_file_name), StartTime.ToString("yyyyMMddHHmmss"))
            Else

                outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_analyze_docs_found_file_name, data_validate_docs_not_found_file_name), StartTime.ToString("yyyyMMddHHmmss"))
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocument Then

            If isValidating Then
                outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_validate_docs_updated_file_name, data_validate_docs_not_updated_file_name), StartTime.ToString("yyyyMMddHHmmss"))
            Else
                outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_docs_updated_file_name, data_docs_not_updated_file_name), StartTime.ToString("yyyyMMddHHmmss"))
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocument Then

            ' Create New Document:
            ' Image File (If Exists in UNC Source / cataloged) 
            ' Data File (Metadata)
            ' Document number from the data file (using validation logic) gets saved into table to tell the doc number and existing flag status.

            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then

                If isValidating Then
                    ' For create, an existing number goes to a "not_created" list and a new one to
                    ' a "created" list. Update does the opposite, where found means "updated".
                    outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_and_images_validate_docs_not_created_file_name, data_and_images_validate_docs_created_file_name), StartTime.ToString("yyyyMMddHHmmss"))
                Else
                    outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_and_images_docs_not_created_file_name, data_and_images_docs_created_file_name), StartTime.ToString("yyyyMMddHHmmss"))
                End If
            Else

                If isValidating Then
                    outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_validate_docs_not_created_file_name, data_validate_docs_created_file_name), StartTime.ToString("yyyyMMddHHmmss"))
                Else

                    outputFileName = String.Format("{0}_{1}.txt", If(existsInDocumentPro, data_docs_not_created_file_name, data_docs_created_file_name), StartTime.ToString("yyyyMMddHHmmss"))
                End If
            End If
        End If

        Return outputFileName
    End Function

#End Region

#End Region

End Class
