' Writes the plain-text report files left by a data integration run and prepares the data access
' objects the processor uses. _WriteDataResultsToFiles first makes sure the shared output folder
' exists, then calls the report writers in a fixed order, adding the image reports only for the
' DataAndImages choice and skipping the truncated and invalid field reports when mappings are
' auto-detected. Each image report file is named from a prefix chosen by the wizard choices plus
' the run's StartTime stamp. The DAL loaders are wrapped in Lazy instances, and each falls back to
' a parameterless constructor when no connection string is set.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.DAL


Partial Public Class DataIntegrationProcessor

#Region "Constants"

#End Region

#Region "Fields"

#End Region

#Region "Private Methods - Writing Data and Images Results"

    ''' <summary>
    ''' write data and images results
    ''' </summary>
    ''' <param name="args">Arguments</param>
    ''' <param name="results">Results</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DocuProCommunication)>
    Private Sub _WriteDataImagesResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)

        ' Both image reports are skipped when there is no wizard data or no results; a run can
        ' write either report, both, or neither, depending on how many images each document has.
        If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then

            ''  There are documents found with mapped images
            If results.Documents.Any(Function(item) item.Images.Count > 0) Then
                ' The name stays empty when Step2Choice is neither AnalyzeData nor
                ' CreateDocuments, so the file is then named just "_" plus the stamp plus ".txt".
                Dim FileName As String = String.Empty

                If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeData Then
                    FileName = data_and_images_analyze_docs_with_found_mapped_images
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                    If args.IsValidating Then
                        FileName = data_and_images_create_validate_docs_with_found_mapped_images
                    Else
                        FileName = data_and_images_create_docs_with_found_mapped_images
                    End If
                End If

                ' The fourteen-digit yyyyMMddHHmmss stamp comes from StartTime, not the current
                ' clock, so every report file from one run carries the same stamp.
                Dim OutputFile As String = $"{FileName}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
                Dim FileLocation = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, OutputFile)
                Dim FileContent As New StringBuilder()

                ' The lazy pattern removes each tag on its own, so "<b>Title</b>" becomes "Title";
                ' a greedy match would delete everything from the first "<" to the last ">".
                Dim FormattedText = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
                FileContent.AppendLine(FormattedText)
                ' "N0" adds group separators and no decimals, so 1234 documents print as "1,234"
                ' under an English culture; the separator follows the current culture.
                FileContent.AppendLine($"Number of documents with mapped images that were found and added: {results.Documents.Where(Function(item) item.Images.Count > 0).Count().ToString("N0")}")
                FileContent.AppendLine()

                ' Each document gets its number on one line, then one indented line per image,
                ' then a blank line to separate it from the next document.
                For Each item In results.Documents.Where(Function(doc) doc.Images.Count > 0)

                    FileContent.AppendLine($"{item.DocumentNumber}")
                    For Each imgItem In item.Images
                        FileContent.AppendLine($"     Page {imgItem.ToString()}")
                    Next
                    FileContent.AppendLine()

                Next

                ' WriteAllText replaces any file of the same name, so rerunning with the same
                ' StartTime overwrites the earlier report.
                File.WriteAllText(FileLocation, FileContent.ToString())
            End If

            ''  There are documents with no images found!
            If results.Documents.Any(Function(item) item.Images.Count = 0) Then
                ' This second report is built independently of the first, repeating the same
                ' header text so the file can be read alone.
                Dim FileName As String = String.Empty

                If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeData Then
                    FileName = data_and_images_anlyze_docs_with_no_images_file_name
                ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateDocuments Then
                    If args.IsValidating Then
                        FileName = data_and_images_create_validate_docs_with_no_images_file_name
                    Else
                        FileName = data_and_images_create_docs_with_no_images_in_source_file_name
                    End If
                End If

                Dim OutputFile As String = $"{FileName}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"

                Dim FileLocation = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, OutputFile)
                Dim FileContent As New StringBuilder()
                Dim FormattedText = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
                FileContent.AppendLine(FormattedText)
                FileContent.AppendLine($"Number of documents with no mapped image or image not found: {results.Documents.Where(Function(item) item.Images.Count = 0).Count().ToString("N0")}")
                FileContent.AppendLine()

                ' The documents with no images are split by HasMappedImages into two groups, no
                ' mapping at all and mapped but not found, so the two section counts add up to the
                ' header count; these counts are printed without "N0" formatting.
                If results.Documents.Any(Function(doc) doc.Images.Count = 0 AndAlso Not doc.HasMappedImages) Then
                    FileContent.AppendLine($"Documents without image mappings: {results.Documents.Where(Function(doc) doc.Images.Count = 0 AndAlso Not doc.HasMappedImages).Count()}")

                    For Each item In results.Documents.Where(Function(doc) doc.Images.Count = 0 AndAlso Not doc.HasMappedImages)
                        FileContent.AppendLine($"{item.DocumentNumber}")
                    Next
                End If

                If results.Documents.Any(Function(doc) doc.Images.Count = 0 AndAlso doc.HasMappedImages) Then
                    ' The blank line separates this section from the one above; when the first
                    ' section is absent it adds a second empty line after the header.
                    FileContent.AppendLine()
                    FileContent.AppendLine($"Documents with mapped images that do not exist in the file system: {results.Documents.Where(Function(doc) doc.Images.Count = 0 AndAlso doc.HasMappedImages).Count()}")
                    For Each item In results.Documents.Where(Function(doc) doc.Images.Count = 0 AndAlso doc.HasMappedImages)
                        FileContent.AppendLine($"{item.DocumentNumber}")
                    Next
                End If

                File.WriteAllText(FileLocation, FileContent.ToString())

            End If

        End If

    End Sub

    ''' <summary>
    ''' write data results to files
    ''' </summary>
    ''' <param name="args">Arguments</param>
    ''' <param name="results">Results</param>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DocuProCommunication)>
    Private Sub _WriteDataResultsToFiles(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)

        ' Created up front because every writer below writes into this folder and
        ' File.WriteAllText fails when the directory does not exist.
        If Not Directory.Exists(_wizardData.SharedSettings.OutputFileFolder) Then
            Directory.CreateDirectory(_wizardData.SharedSettings.OutputFileFolder)
        End If

        _WriteDataMainResults(args, results)

        _WriteDataFoundDocumentsResults(args, results)

        _WriteDataNotFoundDocumentsResults(args, results)

        ' Image reports apply only when images were part of the integration choice.
        If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
            _WriteDataImagesResults(args, results)
        End If

        _WriteAnalyzeDataDuplicateLineResults(args, results)

        ' In auto-detect mode no field mapping is applied, so the truncated and invalid field
        ' reports are not written.
        If _wizardData.Step2Choice <> DataIntegrationWizardStep2Choice.AutoDetectFieldMapping Then
            _WriteAnalyzeDataTruncatedFieldsResults(args, results)

            _WriteAnalyzeDataInvalidFieldValuesResults(args, results)
        End If

        ' Each added-item report is written only when that list has at least one entry, so no
        ' empty files are produced.
        If results.AddedCities.Any() Then _WriteDataAddedCitiesResults(args, results)
        If results.AddedSubdivisions.Any() Then _WriteDataAddedSubdivisionsResults(args, results)
        If results.AddedInstruments.Any() Then _WriteDataAddedInstrumentsResults(args, results)

    End Sub
#End Region

#Region "Private Methods - DAL Related"

    ''' <summary>
    ''' gets min township and range digits options
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Sub _GetOptions()

        ' A new OptionsDal is created on each call instead of using the lazy DALs, because it
        ' needs only these two lookups.
        Dim dal = New OptionsDal(_connectionString)

        Dim minTwpDigit As String = dal.GetOptionValue(New OptionCriteria("max_twp_digits"))
        Dim minRgeDigit As String = dal.GetOptionValue(New OptionCriteria("max_rge_digits"))

        ' A missing or non-numeric value gives 0; a decimal value passes IsNumeric and CInt rounds
        ' it to even, so "2.5" becomes 2 and "3.5" becomes 4.
        MinimumTownshipDigits = If(IsNumeric(minTwpDigit), CInt(minTwpDigit), 0)
        MinimumRangeDigits = If(IsNumeric(minRgeDigit), CInt(minRgeDigit), 0)

    End Sub

    ''' <summary>
    ''' gets machine name
    ''' </summary>
    ''' <returns>Machine Name</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DocuProCommunication)>
    Private Function _GetMachineName() As String

        Dim ComputerName As String

        Try
            ' In a Remote Desktop session CLIENTNAME holds the name of the connecting client; a
            ' local console session reports "Console", which is cleared so the local name is used.
            ComputerName = Environment.GetEnvironmentVariable("CLIENTNAME")

            If ComputerName = "Console" Then
                ComputerName = ""
            End If

        Catch ex As Exception
            ComputerName = ""
        End Try

        ' In Visual Basic, comparing Nothing to "" is True, so an unset variable also falls
        ' through to Environment.MachineName.
        If ComputerName = "" Then
            ComputerName = Environment.MachineName
        End If

        Return ComputerName

    End Function

    ''' <summary>
    ''' initialize DALs
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Sub _InitializeDals()

        ' Each DAL is built on first access to its Value rather than here, so the loaders read
        ' _connectionString at that moment, and a connection string set after this call but before
        ' first use still applies.
        _documentDal = New Lazy(Of DocumentDal)(Function() _LoadDocumentDal())
        _imageDal = New Lazy(Of ImageDal)(Function() _LoadImageDal())
        _utilitiesDal = New Lazy(Of UtilitiesDal)(Function() _LoadUtilitiesDal())
        _legalsDal = New Lazy(Of LegalsDal)(Function() _LoadLegalsDal())
        _instrumentDal = New Lazy(Of InstrumentDal)(Function() _LoadInstrumentDal())

    End Sub

    ''' <summary>
    ''' loads document DAL
    ''' </summary>
    ''' <returns>DocumentDal</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Function _LoadDocumentDal() As DocumentDal

        ' A blank or whitespace-only connection string selects the parameterless constructor; the
        ' other loaders below follow the same rule for their DAL types.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New DocumentDal()
        End If

        Return New DocumentDal(_connectionString)

    End Function

    ''' <summary>
    ''' loads image DAL
    ''' </summary>
    ''' <returns>ImageDal</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Function _LoadImageDal() As ImageDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New ImageDal()
        End If

        Return New ImageDal(_connectionString)

    End Function

    ''' <summary>
    ''' loads instrument DAL
    ''' </summary>
    ''' <returns>InstrumentDal</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Function _LoadInstrumentDal() As InstrumentDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New InstrumentDal()
        End If

        Return New InstrumentDal(_connectionString)

    End Function

    ''' <summary>
    ''' loads legals DAL
    ''' </summary>
    ''' <returns>LegalsDal</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Function _LoadLegalsDal() As LegalsDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New LegalsDal()
        End If

        Return New LegalsDal(_connectionString)

    End Function

    ''' <summary>
    ''' loads utilities DAL
    ''' </summary>
    ''' <returns>UtilitiesDal</returns>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Function _LoadUtilitiesDal() As UtilitiesDal

        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New UtilitiesDal()
        End If

        Return New UtilitiesDal(_connectionString)

    End Function

#End Region

#Region "Event Handles"

    ''' <summary>
    ''' The Boolean argument is not consulted; every invocation sets IsCancelling to True, and
    ''' nothing here sets it back.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ThirdpartySoftware)>
    Private Sub BackgroundWorker_Cancelled(obj As Boolean)

        IsCancelling = True

    End Sub
#End Region

End Class
