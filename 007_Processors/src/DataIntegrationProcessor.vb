' Drives the data integration wizard. It reads a data file and walks image folders, then creates
' or attaches documents and images in the database and writes the outcome to result files in the
' chosen output folder. Each public entry point follows the same steps: record StartTime,
' optionally load the resource path and department name, run the long processing step, record
' EndTime, and then write results unless a cancel request arrived meanwhile. Shared state such as
' the wizard selections, timing, the lazily built DAL objects and the images-only result holders
' lives in fields. Helper methods read and fill these fields instead of passing them around.
Imports DocuProCommon
Imports ExpEval
Imports System.IO
Imports System.Text

Partial Public Class DataIntegrationProcessor
#Region "Constants"
    Private Const event_source As String = "Data Integration Wizard"

    ''' <summary>
    ''' Bounds of a 32-bit SQL Server int column, held as Long so that values outside the range can
    ''' be compared against them without overflowing first.
    ''' </summary>
    Private Const sql_server_min_int_value As Long = -2147483648
    Private Const sql_server_max_int_value As Long = 2147483647

    ''' <summary>
    ''' Base names for the result files written per wizard action. The prefix names the information
    ''' type (data, data and images, images), then the action, then which group of documents the
    ''' file lists.
    ''' </summary>
    Private Const data_and_images_analyze_docs_found_file_name As String = "data_and_images_analyze_docs_found"
    Private Const data_analyze_docs_found_file_name As String = "data_analyze_docs_found"

    Private Const data_validate_docs_not_found_file_name As String = "data_analyze_docs_not_found"
    Private Const data_and_images_validate_docs_not_found_file_name As String = "data_and_images_analyze_docs_not_found"

    Private Const data_validate_docs_updated_file_name As String = "data_update_validate_docs_updated"
    Private Const data_validate_docs_deleted_file_name As String = "data_delete_validate_docs_deleted"
    Private Const data_validate_docs_not_updated_file_name As String = "data_update_validate_docs_not_updated"
    Private Const data_validate_docs_not_deleted_file_name As String = "data_delete_validate_docs_not_deleted"

    Private Const data_docs_updated_file_name As String = "data_update_docs_updated"
    Private Const data_docs_deleted_file_name As String = "data_delete_docs_deleted"
    Private Const data_docs_not_updated_file_name As String = "data_update_docs_not_updated"
    Private Const data_docs_not_deleted_file_name As String = "data_delete_docs_not_deleted"

    Private Const data_validate_docs_created_file_name As String = "data_create_validate_docs_created"
    Private Const data_and_images_validate_docs_created_file_name As String = "data_and_images_create_validate_docs_created"
    Private Const data_validate_docs_not_created_file_name As String = "data_create_validate_docs_not_created"
    Private Const data_and_images_validate_docs_not_created_file_name As String = "data_and_images_create_validate_docs_not_created"
    Private Const data_docs_created_file_name As String = "data_create_docs_created"
    Private Const data_and_images_docs_created_file_name As String = "data_and_images_create_docs_created"
    Private Const data_docs_not_created_file_name As String = "data_create_docs_not_created"
    Private Const data_and_images_docs_not_created_file_name As String = "data_and_images_create_docs_not_created"

    ''' <summary>
    ''' Base names for documents whose mapped images were missing, used by the analyze, create and
    ''' create-validate flows of the data-and-images path.
    ''' </summary>
    Private Const data_and_images_anlyze_docs_with_no_images_file_name As String = "data_and_images_analyze_docs_with_no_images"
    Private Const data_and_images_create_docs_with_no_images_in_source_file_name As String = "data_and_images_create_docs_with_no_images_in_source"
    Private Const data_and_images_create_validate_docs_with_no_images_file_name As String = "data_and_images_create_validate_docs_with_no_images"

    Private Const data_and_images_analyze_docs_with_found_mapped_images As String = "data_and_images_analyze_docs_with_found_mapped_images"
    Private Const data_and_images_create_docs_with_found_mapped_images As String = "data_and_images_create_docs_with_found_mapped_images"
    Private Const data_and_images_create_validate_docs_with_found_mapped_images As String = "data_and_images_create_validate_docs_with_found_mapped_images"

    ''' <summary>
    ''' Base names for images that were matched, or not matched, against records in the data file,
    ''' for each images action.
    ''' </summary>
    Private Const images_analyze_docs_found_in_data_file_file_name_file_name As String = "images_analyze_docs_found_in_data_file"
    Private Const images_attach_validate_docs_found_in_data_file_file_name As String = "images_attach_validate_docs_found_in_data_file"
    Private Const images_attach_docs_found_in_data_file_file_name As String = "images_attach_docs_found_in_data_file"
    Private Const images_create_validate_docs_found_in_data_file_file_name As String = "images_create_validate_docs_found_in_data_file"
    Private Const images_create_docs_found_in_data_file_file_name As String = "images_create_docs_found_in_data_file"

    Private Const images_analyze_docs_not_found_in_data_file_file_name As String = "images_analyze_docs_not_found_in_data_File"
    Private Const images_attach_validate_docs_not_found_in_data_file_file_name As String = "images_attach_validate_docs_not_found_in_data_file"
    Private Const images_attach_docs_not_found_in_data_file_file_name As String = "images_attach_docs_not_found_in_data_file"
    Private Const images_create_validate_docs_not_found_in_data_file_file_name As String = "images_create_validate_docs_not_found_in_data_file"
    Private Const images_create_docs_not_found_in_data_file_file_name As String = "images_create_docs_not_found_in_data_file"

    ''' <summary>
    ''' Base names for images whose document already exists in the database, split by create and
    ''' attach actions.
    ''' </summary>
    Private Const images_analyze_docs_found_in_document_pro_file_name As String = "images_analyze_docs_found_in_document_pro"
    Private Const images_create_validate_docs_found_in_document_pro_file_name As String = "images_create_validate_docs_found_in_document_pro"
    Private Const images_create_docs_found_in_document_pro_file_name As String = "images_create_docs_found_in_document_pro"
    Private Const images_attach_validate_docs_found_in_document_pro_file_name As String = "images_attach_validate_docs_found_in_document_pro"
    Private Const images_attach_docs_found_in_document_pro_file_name As String = "images_attach_docs_found_in_document_pro"

    'Duplicated lines
    Private Const data_analyze_duplicated_lines_file_name As String = "data_analyze_duplicated_lines"

    ''' <summary>
    ''' Duplicated-line base names follow the same information-type, action, validate pattern as the
    ''' other result files.
    ''' </summary>
    Private Const data_and_images_analyze_duplicated_lines_file_name As String = "data_and_images_analyze_duplicated_lines"

    Private Const data_update_validate_duplicated_lines_file_name As String = "data_update_validate_duplicated_lines"

    Private Const data_update_duplicated_lines_file_name As String = "data_update_duplicated_lines"

    Private Const data_create_validate_duplicated_lines_file_name As String = "data_create_validate_duplicated_lines"

    Private Const data_delete_validate_duplicated_lines_file_name As String = "data_delete_validate_duplicated_lines"

    Private Const data_and_images_create_validate_duplicated_lines_file_name As String = "data_and_images_create_validate_duplicated_lines"

    Private Const data_create_duplicated_lines_file_name As String = "data_create_duplicated_lines"

    Private Const data_delete_duplicated_lines_file_name As String = "data_delete_duplicated_lines"

    Private Const data_and_images_create_duplicated_lines_file_name As String = "data_and_images_create_duplicated_lines"

#End Region
#Region "Private Properties"
    ''' <summary>
    ''' Lazy wrappers, so each DAL is constructed only on the first access to .Value and not at all
    ''' in runs that never touch it.
    ''' </summary>
    Private _documentDal As Lazy(Of SoldaZa.DAL.DocumentDal)
    Private _imageDal As Lazy(Of SoldaZa.DAL.ImageDal)
    Private _utilitiesDal As Lazy(Of SoldaZa.DAL.UtilitiesDal)
    Private _legalsDal As Lazy(Of SoldaZa.DAL.LegalsDal)
    Private _instrumentDal As Lazy(Of SoldaZa.DAL.InstrumentDal)
    ''' <summary>
    ''' Result holders for the images-only flows. Each entry point replaces the holder with a fresh
    ''' instance before recursing, so results from an earlier run on the same processor never leak
    ''' into the next output.
    ''' </summary>
    Private _imagesOnlyCreateNewResults As DocuProCommon.POCO.DataIntegrationWizard.ImagesOnlyCreateNewResults
    Private _imagesOnlyAttachToExistingResults As DocuProCommon.POCO.DataIntegrationWizard.ImageResults


    ''' <summary>
    ''' Wizard selections (step choices and shared settings) read by nearly every method. The field
    ''' is fixed at construction.
    ''' </summary>
    Private ReadOnly _wizardData As DocuProCommon.POCO.DataIntegrationWizardData
    Private ReadOnly _connectionString As String

    ''' <summary>
    ''' EndTime and StartTime frame one run. They appear in the review text, and StartTime stamps
    ''' output file names, so every file written during one run shares the same timestamp.
    ''' </summary>
    Private Property EndTime As Date
    ''' <summary>
    ''' Checked after the long processing step of each entry point. When it is true, the run exits
    ''' without writing result files or opening Explorer.
    ''' </summary>
    Private Property IsCancelling As Boolean
    Public Property MinimumTownshipDigits As Integer
    Public Property MinimumRangeDigits As Integer
    Private Property StartTime As Date
    ''' <summary>
    ''' Root folder that receives copied images under an "images" subfolder. It is loaded from the
    ''' "resource_path" option by the entry points that create records.
    ''' </summary>
    Private Property ResourcePath As String
    ''' <summary>
    ''' Department name loaded by id, used as the first folder of each image's relative path.
    ''' </summary>
    Private Property DepartmentName As String
#End Region


#Region "Construtors"
    ''' <summary>
    ''' Subscribes to the cancel event before anything else. Unlike the other constructor, it does
    ''' not set _connectionString or call _GetOptions.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub New(ByVal wizardData As DocuProCommon.POCO.DataIntegrationWizardData)
        'Subscribe to event to listen for request to cancel
        Core.DocuProCommonModule.DocuProEventAggregator.GetEvent(Of Events.BackgroundWorkerCancelled)().Subscribe(AddressOf BackgroundWorker_Cancelled)
        _wizardData = wizardData
        _InitializeDals()
    End Sub

    ''' <summary>
    ''' Sets the connection string before _GetOptions and _InitializeDals run, so both see it.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub New(ByVal connectionString As String, ByVal wizardData As DocuProCommon.POCO.DataIntegrationWizardData)
        'Subscribe to event to listen for request to cancel
        Core.DocuProCommonModule.DocuProEventAggregator.GetEvent(Of Events.BackgroundWorkerCancelled)().Subscribe(AddressOf BackgroundWorker_Cancelled)
        _wizardData = wizardData
        _connectionString = connectionString
        _GetOptions()
        _InitializeDals()
    End Sub

#End Region

#Region "Public Method"
    ''' <summary>
    ''' Creates New Documents in DocuPro from Validation of existing Data or manually selected field value pairs, 
    ''' Checks for image matches as a course of action and creates image records, if necessary.  Looks for matches 
    ''' in the Name Index for New Documents with Borrowers and Business Names.
    ''' </summary>
    ''' <param name="args"></param>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LoggingOnly)>
    Public Sub ProcessData(ByVal args As Arguments.DataIntegrationWizardDataArgs)
        ' StartTime is taken before the option and department lookups, so the reported duration
        ' includes them.
        StartTime = Now
        Dim optDal = New SoldaZa.DAL.OptionsDal(_connectionString)
        Dim deptDal As New SoldaZa.DAL.DepartmentDal(_connectionString)
        ResourcePath = optDal.GetOptionValue(New DocuProCommon.Criteria.OptionCriteria("resource_path"))
        ' ResourcePath and DepartmentName must be loaded before any image is added, because
        ' _AddNewImage builds both the stored relative path and the copy destination from them.
        DepartmentName = deptDal.GetDepartmentName(_wizardData.SharedSettings.DepartmentId)

        'Read data file and get records to process
        Dim plmResults = _ReadDataFile(args.IsValidating)

        ' EndTime marks the end of reading and processing. Writing the output files happens after
        ' it and is not included.
        EndTime = Now

        If IsCancelling Then
            Exit Sub
        Else
            'Output results to files
            _WriteDataResultsToFiles(args, plmResults)
            ' Opens the output folder in Explorer so the user sees the files just written. This
            ' only happens on the non-cancelled path.
            System.Diagnostics.Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)
        End If
    End Sub

    ''' <summary>
    ''' Creates New Documents in DocuPro from Validation of existing Data or manually selected field value pairs, 
    ''' Checks for image matches as a course of action and creates image records, if necessary.  Looks for matches 
    ''' in the Name Index for New Documents with Borrowers and Business Names.
    ''' </summary>
    ''' <param name="args"></param>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LoggingOnly)>
    Public Sub ProcessDataAndImages(ByVal args As Arguments.DataIntegrationWizardDataArgs)
        ' Unlike ProcessData, StartTime is set after the option and department lookups. Any
        ' Step2Choice other than the two tested below does nothing, and writes no files.
        Dim optDal = New SoldaZa.DAL.OptionsDal(_connectionString)
        Dim deptDal As New SoldaZa.DAL.DepartmentDal(_connectionString)
        ResourcePath = optDal.GetOptionValue(New DocuProCommon.Criteria.OptionCriteria("resource_path"))
        DepartmentName = deptDal.GetDepartmentName(_wizardData.SharedSettings.DepartmentId)
        StartTime = Now
        If _wizardData.Step2Choice = DocuProCommon.Enums.DataIntegrationWizardStep2Choice.CreateNewFromDataAndImages Then
            _CreateNewFromDataAndImages(args)
        ElseIf _wizardData.Step2Choice = DocuProCommon.Enums.DataIntegrationWizardStep2Choice.AnalyzeImagesAndData Then
            _AnalyzeImagesAndData(args)
        End If
    End Sub

    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub AnalyzeImages(ByVal directoryToProcess As String, ByVal args As Arguments.DataIntegrationWizardDataArgs)
        ' AnalyzeImages does not load ResourcePath or DepartmentName, so it relies on values from
        ' an earlier run or leaves them empty.
        StartTime = Now
        ' Results are collected in a local holder, not in the shared images-only fields.
        Dim results As New POCO.DataIntegrationWizard.ImageResults

        'Recurse the directory for image files.
        _RecurseImageDirectory(directoryToProcess, args.IsValidating, results, If(_wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.DataExchangeProcessor, _ReadDataFile(args.IsValidating), Nothing))

        EndTime = Now

        If IsCancelling Then
            Exit Sub
        Else
            'Output results to files
            _WriteAnalyzeImagesResultsToFiles(args, results)
            System.Diagnostics.Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)
        End If
    End Sub

    ''' <summary>
    ''' Describes one wizard field: its table, database column and property name.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Function GetDocumentProField(ByVal field As Enums.DataIntegrationWizardDocumentProFields) As POCO.DocumentProField
        'Declare my variables
        Dim docuProField As New DocuProCommon.POCO.DocumentProField

        'Set the table name based on the Enums value
        docuProField.TableName = _GetDocumentProTableNameForField(field)
        ' Database column metadata is loaded only for fields that map to a table.
        docuProField.DocumentProFieldName = _GetDocumentProFieldName(field)
        docuProField.PropertyFieldName = _GetPropertyFieldName(field)
        docuProField.Field = field

        If Not String.IsNullOrWhiteSpace(docuProField.TableName) Then
            ' The DAL returns the object to use from here on. The local is replaced, so any values
            ' it sets, such as data type and length, come back with it.
            docuProField = _utilitiesDal.Value.LoadDocumentProField(docuProField)
        Else
            ' Book and Page have no table mapping, so no metadata can be loaded. They are given a
            ' fixed varchar type and the text "n/a" as max length so that later display code has
            ' values to show.
            If docuProField.Field = Enums.DataIntegrationWizardDocumentProFields.Book OrElse docuProField.Field = Enums.DataIntegrationWizardDocumentProFields.Page Then
                'For now set the values that would not have been avaiable from above but we need
                docuProField.DataType = "varchar"
                docuProField.MaxLength = "n/a"
            End If

        End If

        'Return the field object
        Return docuProField
    End Function
#End Region

    ''' <summary>
    ''' Builds the review summary as HTML-style lines, each with a bold label and a trailing
    ''' &lt;br&gt;. When _wizardData is Nothing, it returns an empty string.
    ''' </summary>
    Public Function GetFormattedReviewText(ByVal baseTitle As String,
                                            ByVal secondaryTitle As String,
                                            ByVal connectionText As String,
                                            ByVal isForTextOutput As Boolean) As String
        Dim reviewText As New System.Text.StringBuilder

        If _wizardData IsNot Nothing Then
            ' Start and end times are included only for text output, since they are known only
            ' after a run has finished.
            If isForTextOutput Then
                reviewText.AppendLine(String.Format("<b>Processing Start Time:</b> {0}<br>", StartTime.ToString))
                reviewText.AppendLine(String.Format("<b>Processing End Time:</b> {0}<br>", EndTime.ToString))
            End If

            reviewText.AppendLine(String.Format("<b>Information Type:</b> {0}<br>", baseTitle))

            reviewText.AppendLine(String.Format("<b>Action Selection:</b> {0}<br>", secondaryTitle))

            ' The data file line appears only for choices that read a data file. The image folder
            ' and name format appear only for choices that walk images. ImagesAndData shows both.
            If _wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.ImagesAndData OrElse _wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.DataOnly Then
                reviewText.AppendLine(String.Format("<b>Data File:</b> {0}<br>", _wizardData.SharedSettings.DataFile))
            End If

            If _wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.ImagesAndData OrElse _wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.ImagesOnly Then
                reviewText.AppendLine(String.Format("<b>Images Folder:</b> {0}<br>", _wizardData.SharedSettings.ImagesFolder))
                reviewText.AppendLine(String.Format("<b>Images Filename Format:</b> {0}<br>", _wizardData.SharedSettings.ImageNameFormat))
            End If

            reviewText.AppendLine(String.Format("<b>Database:</b> {0}<br>", connectionText))

            reviewText.AppendLine(String.Format("<b>Department:</b> {0}<br>", _wizardData.SharedSettings.DepartmentName))

            ' Instrument, default record date and notes are skipped for the three actions that
            ' never create documents. For example, with ImagesOnly plus
            ' AttachToExistingDocumentsImagesOnly the text lists information type, action, images
            ' folder, filename format, database, department and output folder.
            If _wizardData.Step2Choice <> Enums.DataIntegrationWizardStep2Choice.AnalyzeImagesAndData AndAlso
                    _wizardData.Step2Choice <> Enums.DataIntegrationWizardStep2Choice.DeleteExistingDocumentsImagesOnly AndAlso
                    _wizardData.Step2Choice <> Enums.DataIntegrationWizardStep2Choice.AttachToExistingDocumentsImagesOnly Then

                reviewText.AppendLine(String.Format("<b>Instrument:</b> {0}<br>", _wizardData.SharedSettings.InstrumentName))
                ' The default record date appears only when one was set.
                If _wizardData.SharedSettings.DefaultRecordDate.HasValue Then reviewText.AppendLine(String.Format("<b>Default Record Date:</b> {0}<br>", _wizardData.SharedSettings.DefaultRecordDate.Value.ToShortDateString))
                reviewText.AppendLine(String.Format("<b>Notes:</b> {0}<br>", _wizardData.SharedSettings.Notes))

            End If

            reviewText.AppendLine(String.Format("<b>Output/Log File Folder:</b> {0}<br>", _wizardData.SharedSettings.OutputFileFolder))

        End If

        Return reviewText.ToString
    End Function

#Region "Images-Only"


    ''' <summary>
    ''' Runs the attach for real: the recursion gets False for validating. The data file, when it is
    ''' read, still uses args.IsValidating.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub ProcessImagesOnlyAttachToExistingDocuments(ByVal args As Arguments.DataIntegrationWizardDataArgs)
        StartTime = Now
        Dim optDal = New SoldaZa.DAL.OptionsDal(_connectionString)
        Dim deptDal As New SoldaZa.DAL.DepartmentDal(_connectionString)
        ResourcePath = optDal.GetOptionValue(New DocuProCommon.Criteria.OptionCriteria("resource_path"))
        DepartmentName = deptDal.GetDepartmentName(_wizardData.SharedSettings.DepartmentId)
        ' Fresh result holder, filled by the recursion and then read by the writer below.
        _imagesOnlyAttachToExistingResults = New POCO.DataIntegrationWizard.ImageResults

        ' The data file is read only for the DataExchangeProcessor step-1 choice. Otherwise the
        ' recursion receives Nothing for the records.
        _RecurseImageDirectoryForImagesOnlyAttachToExisting(_wizardData.SharedSettings.ImagesFolder, False, If(_wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.DataExchangeProcessor, _ReadDataFile(args.IsValidating), Nothing))

        EndTime = Now

        If IsCancelling Then
            Exit Sub
        Else
            'Output results to files
            _WriteImagesOnlyAttachToExistingDocumentsResults(args)
            System.Diagnostics.Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)
        End If

    End Sub

    ''' <summary>
    ''' Real create run: the recursion and the writer both get False. Unlike the attach entry
    ''' points, this one does not open Explorer.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub ProcessImagesOnlyCreateNew(ByVal baseTitle As String, ByVal secondaryTitle As String, ByVal connectionText As String)
        StartTime = Now
        Dim optDal = New SoldaZa.DAL.OptionsDal(_connectionString)
        Dim deptDal As New SoldaZa.DAL.DepartmentDal(_connectionString)
        ResourcePath = optDal.GetOptionValue(New DocuProCommon.Criteria.OptionCriteria("resource_path"))
        DepartmentName = deptDal.GetDepartmentName(_wizardData.SharedSettings.DepartmentId)
        ' Fresh holder shared between _RecurseImageDirectoryForImagesOnlyCreateNew and
        ' _WriteImagesOnlyAddNewDocumentsResults.
        _imagesOnlyCreateNewResults = New POCO.DataIntegrationWizard.ImagesOnlyCreateNewResults

        _RecurseImageDirectoryForImagesOnlyCreateNew(_wizardData.SharedSettings.ImagesFolder, False)

        EndTime = Now

        ' On cancel the Sub exits here. Only a non-cancelled run reaches the writer after the If
        ' block.
        If IsCancelling Then
            Exit Sub
        Else

        End If

        'Output results to files
        _WriteImagesOnlyAddNewDocumentsResults(False, baseTitle, secondaryTitle, connectionText)
    End Sub

    ''' <summary>
    ''' Validation counterpart of the attach run: it passes True to the recursion and does not load
    ''' ResourcePath or DepartmentName.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub ValidateImagesOnlyAttachToExisting(ByVal args As Arguments.DataIntegrationWizardDataArgs)
        StartTime = Now
        _imagesOnlyAttachToExistingResults = New POCO.DataIntegrationWizard.ImageResults

        ' The records come from the data file only for DataExchangeProcessor, as in the real
        ' attach run.
        _RecurseImageDirectoryForImagesOnlyAttachToExisting(_wizardData.SharedSettings.ImagesFolder, True, If(_wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.DataExchangeProcessor, _ReadDataFile(args.IsValidating), Nothing))

        EndTime = Now

        If IsCancelling Then
            Exit Sub
        Else
            'Output results to files
            _WriteImagesOnlyAttachToExistingDocumentsResults(args)
            System.Diagnostics.Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)
        End If
    End Sub

    ''' <summary>
    ''' Validation counterpart of ProcessImagesOnlyCreateNew: it passes True to both recursion and
    ''' writer and skips the resource path and department lookups.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.ThrowAway)>
    Public Sub ValidateImagesOnlyCreateNew(ByVal baseTitle As String, ByVal secondaryTitle As String, ByVal connectionText As String)
        StartTime = Now
        _imagesOnlyCreateNewResults = New POCO.DataIntegrationWizard.ImagesOnlyCreateNewResults

        _RecurseImageDirectoryForImagesOnlyCreateNew(_wizardData.SharedSettings.ImagesFolder, True)

        EndTime = Now

        ' On cancel the Sub exits before writing. Otherwise it falls through to the writer.
        If IsCancelling Then
            Exit Sub
        Else

        End If

        'Output results to files
        _WriteImagesOnlyAddNewDocumentsResults(True, baseTitle, secondaryTitle, connectionText)
    End Sub

#End Region
#Region "Event Log"
    ''' <summary>
    ''' Writes to the Windows Application log under the wizard's event source, creating that source
    ''' on first use.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LoggingOnly)>
    Public Sub WriteEventLog(ByVal message As String, ByVal entryType As EventLogEntryType)
        ' Checking for and creating an event source needs administrative rights. Any failure,
        ' including a missing permission, is swallowed, so logging never stops a run.
        Try
            If Not EventLog.SourceExists(event_source) Then
                EventLog.CreateEventSource(event_source, "Application")
            End If
            EventLog.WriteEntry(event_source, message, entryType)
        Catch ex As Exception
            'do not log...  we might be checking whether or not we have permissions to write to the event log
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcessData, minus the DAL lookups, which ProcessDataAndImages has already
    ''' done. Which records are created depends on what _ReadDataFile and the writer read from
    ''' _wizardData.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LoggingOnly)>
    Private Sub _CreateNewFromDataAndImages(ByVal args As Arguments.DataIntegrationWizardDataArgs)
        'Read data file and get records to process
        Dim plmResults = _ReadDataFile(args.IsValidating)

        EndTime = Now

        If IsCancelling Then
            Exit Sub
        Else
            'Output results to files
            _WriteDataResultsToFiles(args, plmResults)
            System.Diagnostics.Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)
        End If
    End Sub

    ''' <summary>
    ''' Same body as _CreateNewFromDataAndImages. The difference between analyzing and creating
    ''' comes only from the wizard selections the called methods read.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LoggingOnly)>
    Private Sub _AnalyzeImagesAndData(ByVal args As Arguments.DataIntegrationWizardDataArgs)
        'Read data file and get records to process
        Dim plmResults = _ReadDataFile(args.IsValidating)

        EndTime = Now

        If IsCancelling Then
            Exit Sub
        Else
            'Output results to files
            _WriteDataResultsToFiles(args, plmResults)
            System.Diagnostics.Process.Start("explorer.exe", _wizardData.SharedSettings.OutputFileFolder)
        End If
    End Sub

    ''' <summary>
    ''' Builds and saves one new document with a single primary instrument and a creation event,
    ''' then returns the id set on the entity by the save.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Poco)>
    Private Function _AddNewDocument(ByVal documentNumber As String) As Integer
        'Create the document entity
        Dim documentEntity As New DocuProCommon.Entities.DocumentEntity
        documentEntity.DocumentNumber = documentNumber
        documentEntity.DepartmentId = _wizardData.SharedSettings.DepartmentId
        ' DocumentDate, CreateDateTime, LastModifiedDateTime and the event time each call Now
        ' separately, so they can differ by a few ticks.
        documentEntity.DocumentDate = Now
        ' Pads to 20 characters with leading zeros so padded numbers sort as text in numeric
        ' order. For example, "1234" becomes 16 zeros followed by 1234. Numbers longer than 20
        ' characters are left unchanged.
        documentEntity.DocumentNumberPadded = documentNumber.PadLeft(20, "0"c)
        documentEntity.ReturnToSelectionName = String.Empty
        documentEntity.ReceivedFrom = String.Empty
        documentEntity.ReturnTo = String.Empty
        documentEntity.ReturnAddressLine1 = String.Empty
        documentEntity.ReturnAddressLine2 = String.Empty
        documentEntity.ReturnCity = String.Empty
        documentEntity.ReturnState = String.Empty
        documentEntity.ReturnZip = String.Empty
        documentEntity.Notes = _wizardData.SharedSettings.Notes
        documentEntity.UCCDescription = String.Empty
        documentEntity.ReleasedBy = String.Empty
        documentEntity.FileNumber = String.Empty
        documentEntity.CreateDateTime = Now
        documentEntity.CreatorId = 1 '----system Account
        documentEntity.LastModifiedDateTime = Now
        documentEntity.LastModificationId = 1 '----system Account
        documentEntity.PrintReturnLabel = True
        documentEntity.IsERecorded = False
        documentEntity.EVendorId = 0
        documentEntity.InternalNotes = String.Empty
        documentEntity.Source = "PAPER"
        documentEntity.ReturnMethod = String.Empty
        ' Without a default record date, it uses the smallest value a SQL Server datetime column
        ' accepts, because DateTime.MinValue would be out of range for the database.
        documentEntity.DateRecorded = If(_wizardData.SharedSettings.DefaultRecordDate.HasValue, _wizardData.SharedSettings.DefaultRecordDate.Value, System.Data.SqlTypes.SqlDateTime.MinValue.Value)
        documentEntity.ReceiptId = 0
        documentEntity.Pages = 0
        documentEntity.DocumentInstruments = New List(Of DocuProCommon.Entities.DocumentInstrumentEntity)

        'Add document Event Log
        Dim docEventEntity As New DocuProCommon.Entities.EventLogEntity
        docEventEntity.Title = "Document Created"
        docEventEntity.UserId = 1
        docEventEntity.EventDateTime = Now
        docEventEntity.Details = "Document was converted into Document Pro."
        docEventEntity.ItemType = 2
        ' Tags the event with the workstation that ran the conversion.
        docEventEntity.Workstation = _GetMachineName()

        'Add instrument
        Dim instrument As New DocuProCommon.Entities.DocumentInstrumentEntity
        ' The instrument comes from the wizard settings. Book and page start empty and are marked
        ' primary, being the document's only instrument.
        instrument.InstrumentId = _wizardData.SharedSettings.InstrumentId
        instrument.Book = String.Empty
        instrument.Page = String.Empty
        instrument.IsPrimary = True
        documentEntity.DocumentInstruments.Add(instrument)


        'Save the document
        _documentDal.Value.AddDocumentEntityWithRelatedEntities(documentEntity, docEventEntity)

        ' The id is read after the save, so it is meaningful only if
        ' AddDocumentEntityWithRelatedEntities fills DocumentId on the entity passed in.
        Return documentEntity.DocumentId
    End Function

    ''' <summary>
    ''' Inserts an image record for a document, then copies the image file into the resource images
    ''' tree under the same relative path that the record stores.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.Poco)>
    Private Sub _AddNewImage(ByVal imageFile As FileInfo, ByVal documentId As Integer, ByVal pageNumber As Integer, ByVal recordDate As Date)

        'Save to the database
        Dim imageEntity = New DocuProCommon.Entities.ImageEntity
        imageEntity.DocumentId = documentId
        imageEntity.Filename = imageFile.Name
        imageEntity.ImageTypeId = 1 'Document default value
        imageEntity.PageNumber = pageNumber
        imageEntity.LastModified = Now
        ' The relative path is department, year, abbreviated month name and day. For example, a
        ' record date in month 3 on day 5 gives Dept\<year>\Mar\5, with the day not zero-padded.
        ' The month name follows the current culture.
        imageEntity.RelativePath = IO.Path.Combine(DepartmentName, recordDate.Year.ToString, MonthName(recordDate.Month, True), recordDate.Day.ToString)
        Dim imageAdded = _imageDal.Value.AddImageEntityAndIncrementDocumentPages(imageEntity)

        'Copy image after ID property set to known
        If imageEntity.ImageId > 0 Then
            Dim imageDestinationFolder As String = IO.Path.Combine(ResourcePath, "images", imageEntity.RelativePath)

            'If folder does not exists, create it.
            If Not Directory.Exists(imageDestinationFolder) Then
                ' CreateDirectory also creates any missing parent folders, such as a new year or
                ' month.
                Directory.CreateDirectory(imageDestinationFolder)
            End If

            ' Overwrite is true, so a file with the same name already in that day's folder is
            ' replaced.
            File.Copy(imageFile.FullName, IO.Path.Combine(imageDestinationFolder, imageFile.Name), True)
        End If
    End Sub

    ''' <summary>
    ''' Parses document and page numbers from an image file name into the ByRef arguments. It
    ''' returns True and records the document number on success. On failure it records the file name
    ''' and returns False.
    ''' </summary>
    <Core.Attributes.ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.LoggingOnly)>
    Private Function _CheckInvalidFileNameFormatAndSetDocument(ByRef results As POCO.DataIntegrationWizard.ImageResults, ByVal fileInfo As FileInfo, ByRef pageNumber As String, ByRef documentNumber As String) As Boolean
        ' Any parse failure, whether thrown by _SetDocumentNumberAndPageNumberOld or by the check
        ' below, lands in the same Catch block. The ByRef arguments keep whatever was assigned
        ' before the failure.
        Try
            _SetDocumentNumberAndPageNumberOld(fileInfo, pageNumber, documentNumber)

            'If for some reason we could not find a document number or the page number is invalid, throw an exception
            If String.IsNullOrWhiteSpace(documentNumber) OrElse Not IsNumeric(pageNumber) Then Throw New Exception("Invalid page number")

            'Otherwise we add the document number to the list found.
            If Not results.DocumentsFromImagesOLD.Contains(documentNumber) Then results.DocumentsFromImagesOLD.Add(documentNumber)

            'indicate that we have no readable error
            Return True
        Catch ex As Exception
            'We cannot pull a document number from the file name.
            If Not results.ImagesWithInvalidFileNameFormats.Contains(fileInfo.Name) Then
                ' A file name is recorded only once. The output line below is therefore written
                ' only on the first failure for that name.
                results.ImagesWithInvalidFileNameFormats.Add(fileInfo.Name)

                'If we have already logged results (creates or would be creates)... don't write this (dups)
                If (_wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.ImagesOnly OrElse _wizardData.Step1Choice = Enums.DataIntegrationWizardStep1Choice.ImagesAndData) AndAlso _wizardData.Step2Choice = Enums.DataIntegrationWizardStep2Choice.AnalyzeImagesAndData Then
                    ' The file name uses the run's StartTime, so all invalid names from one run
                    ' are appended to the same file. AppendAllLines creates the file on the first
                    ' write. Only image-reading step-1 choices combined with the analyze action
                    ' write this file.
                    Dim outputFile = $"images_analyze_invalid_file_formats_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
                    Dim outputPath = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, outputFile)
                    Dim messageLines As New List(Of String)
                    messageLines.Add(fileInfo.Name)

                    'Add messages to output file.(create a new one)
                    File.AppendAllLines(outputPath, messageLines)
                End If
            End If
        End Try


        'indicate that the file name does not follow a readable format.
        Return False
    End Function

#End Region
End Class
