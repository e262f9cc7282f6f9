' Builds a plain-text summary of one data integration run and writes it to the configured output
' folder. The file name and the set of counts both depend on the wizard's step-2 operation
' (analyze, create, update or delete), on whether step 1 included images, and on whether the run
' is only validating. Every count comes from filtering or summing the documents and collections in
' the worker's read results. The header is the formatted review text with its markup tags stripped
' out.
#Region "Imports"

Imports System.IO
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Arguments
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports Processors.Core.Extensions
#End Region

Partial Public Class DataIntegrationProcessor

    ''' <summary>
    ''' Picks a file name, writes the tag-free review header, then appends one line per count for
    ''' the chosen operation, and finally writes the whole text in a single call. Counts use the
    ''' "N0" format, so 12345 prints as "12,345" under an en-US culture.
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Trivial)>
    Private Sub _WriteDataMainResults(ByVal args As DataIntegrationWizardDataArgs, ByVal results As DataIntegrationWorkerReadFileResults)
        ' With no results or no wizard data there is nothing to report, so no file is created.
        If results Is Nothing OrElse _wizardData Is Nothing Then Exit Sub

        ' Stays empty unless Step2Choice matches one of the four operations below.
        Dim fileName As String = String.Empty

        ' Names start with the data scope and operation. Every name ends with StartTime as
        ' fourteen digits, from year down to seconds, so runs started in different seconds get
        ' different files.
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                fileName = String.Format("data_and_images_analyze_summary_{0}.txt", StartTime.ToString("yyyyMMddHHmmss"))
            Else
                fileName = String.Format("data_analyze_summary_{0}.txt", StartTime.ToString("yyyyMMddHHmmss"))
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Create Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                ' For create, update and delete, "validate_" goes right before "summary" in
                ' validation runs. A validating create with images gives
                ' "data_and_images_create_validate_summary_" plus the stamp.
                fileName = String.Format("data_and_images_create_{0}summary_{1}.txt", If(args.IsValidating, "validate_", String.Empty), StartTime.ToString("yyyyMMddHHmmss"))
            Else
                fileName = String.Format("data_create_{0}summary_{1}.txt", If(args.IsValidating, "validate_", String.Empty), StartTime.ToString("yyyyMMddHHmmss"))
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Update Then
            fileName = String.Format("data_update_{0}summary_{1}.txt", If(args.IsValidating, "validate_", String.Empty), StartTime.ToString("yyyyMMddHHmmss"))
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Delete Then
            fileName = String.Format("data_delete_{0}summary_{1}.txt", If(args.IsValidating, "validate_", String.Empty), StartTime.ToString("yyyyMMddHHmmss"))
        End If

        ' The output folder must already exist, because File.WriteAllText does not create
        ' directories.
        Dim writePath As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)

        Dim output As New System.Text.StringBuilder()

        ' The non-greedy pattern removes each tag on its own, so "<b>Title</b>" becomes "Title"
        ' and the text between tags is kept.
        Dim withoutHtmlText As String = System.Text.RegularExpressions.Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)

        output.AppendLine(withoutHtmlText)

        ' In analyze mode, the found and not-found lines split the documents on the same flag, so
        ' together they add up to the "documents found in source files" line.
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Analyze Then
            output.AppendLine(String.Format("Number of records in source file: {0}", results.RecordCount.ToString("N0")))
            output.AppendLine(String.Format("Number of documents found in source files: {0}", results.Documents.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of documents found in Document Pro: {0}", results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count().ToString("N0")))
            output.AppendLine(String.Format("Number of documents not found in Document Pro: {0}", results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")))

            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                ' These three filters cannot overlap and together cover every document: some
                ' images resolved, none resolved although some were mapped, and none mapped at
                ' all.
                output.AppendLine(String.Format("Number of documents with images mapped that exist on the file system: {0}", results.Documents.Where(Function(item) item.Images.Count > 0).Count().ToString("N0")))
                output.AppendLine(String.Format("Number of documents with images mapped that don't exist on the file system: {0}", results.Documents.Where(Function(item) item.Images.Count = 0 AndAlso item.HasMappedImages).Count().ToString("N0")))
                output.AppendLine(String.Format("Number of documents with no images mapped: {0}", results.Documents.Where(Function(item) item.Images.Count = 0 AndAlso Not item.HasMappedImages).Count().ToString("N0")))
            End If

            ' The duplicate-line count and the three "would be added" counts are read straight
            ' from the result collections, with no filtering.
            output.AppendLine(String.Format("Number of lines duplicated in the source file: {0}", results.DuplicateLines.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of cities that would be added: {0}", results.AddedCities.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of subdivisions that would be added: {0}", results.AddedSubdivisions.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of instruments that would be added: {0}", results.AddedInstruments.Count.ToString("N0")))
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Create Then
            output.AppendLine(String.Format("Number of records in source file: {0}", results.RecordCount.ToString("N0")))
            output.AppendLine(String.Format("Number of documents found in source files: {0}", results.Documents.Count.ToString("N0")))
            ' For create, documents not already found are the ones created, and found ones are
            ' skipped. The validating flag only changes the wording, for example "that would be
            ' created" versus "created".
            output.AppendLine(String.Format("Number of documents {0}created: {1}", If(args.IsValidating, "that would be ", String.Empty), results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")))
            output.AppendLine(String.Format("Number of documents {0}created: {1}", If(args.IsValidating, "that would not be ", "not "), results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count().ToString("N0")))

            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                If args.IsValidating Then
                    ' Both branches use the same three filters as the analyze image lines, limited
                    ' to documents not already found. Only the labels differ between a validation
                    ' run and a real run.
                    output.AppendLine(String.Format("Number of documents (that would be added) with images mapped that exist on the file system: {0}", results.Documents.Where(Function(doc) Not doc.WasFoundInSystemOrSource AndAlso doc.Images.Count > 0).Count().ToString("N0")))
                    output.AppendLine(String.Format("Number of documents (that would be added) with images mapped that don't exist on the file system: {0}", results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource AndAlso item.Images.Count = 0 AndAlso item.HasMappedImages).Count().ToString("N0")))
                    output.AppendLine(String.Format("Number of documents (that would be added) with no images mapped: {0}", results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource AndAlso item.Images.Count = 0 AndAlso Not item.HasMappedImages).Count().ToString("N0")))
                Else
                    output.AppendLine(String.Format("Number of documents (that were added) with images mapped and added: {0}", results.Documents.Where(Function(doc) Not doc.WasFoundInSystemOrSource AndAlso doc.Images.Count > 0).Count().ToString("N0")))
                    output.AppendLine(String.Format("Number of documents (that were added) with images mapped that don't exist on the file system: {0}", results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource AndAlso item.Images.Count = 0 AndAlso item.HasMappedImages).Count().ToString("N0")))
                    output.AppendLine(String.Format("Number of documents (that were added) with no images mapped: {0}", results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource AndAlso item.Images.Count = 0 AndAlso Not item.HasMappedImages).Count().ToString("N0")))
                End If
            End If

            output.AppendLine(String.Format("Number of lines duplicated in the source file: {0}", results.DuplicateLines.Count.ToString("N0")))
            ' An empty string here has the same effect as String.Empty: the label becomes "Number
            ' of cities created".
            output.AppendLine(String.Format("Number of cities {0}created: {1}", If(args.IsValidating, "that would be ", ""), results.AddedCities.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of subdivisions {0}created: {1}", If(args.IsValidating, "that would be ", ""), results.AddedSubdivisions.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of instruments {0}created: {1}", If(args.IsValidating, "that would be ", ""), results.AddedInstruments.Count.ToString("N0")))
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Update Then
            output.AppendLine(String.Format("Number of records in source file: {0}", results.RecordCount.ToString("N0")))
            output.AppendLine(String.Format("Number of documents found in source files: {0}", results.Documents.Count.ToString("N0")))
            ' Update reverses the create logic. Documents not found in the system are reported as
            ' not updated, and found ones as updated.
            output.AppendLine(String.Format("Number of documents {0}updated: {1}", If(args.IsValidating, "that would not be ", "not "), results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")))
            output.AppendLine(String.Format("Number of documents {0}updated: {1}", If(args.IsValidating, "that would be ", String.Empty), results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count().ToString("N0")))
            output.AppendLine(String.Format("Number of lines duplicated in the source file: {0}", results.DuplicateLines.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of cities {0}created: {1}", If(args.IsValidating, "that would be ", ""), results.AddedCities.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of subdivisions {0}created: {1}", If(args.IsValidating, "that would be ", ""), results.AddedSubdivisions.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of instruments {0}created: {1}", If(args.IsValidating, "that would be ", ""), results.AddedInstruments.Count.ToString("N0")))
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.Delete Then
            ' For delete, the duplicate-line count comes before the document counts, unlike the
            ' other modes.
            output.AppendLine(String.Format("Number of records in source file: {0}", results.RecordCount.ToString("N0")))
            output.AppendLine(String.Format("Number of lines duplicated in the source file: {0}", results.DuplicateLines.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of documents found in source files: {0}", results.Documents.Count.ToString("N0")))
            output.AppendLine(String.Format("Number of documents found in Document Pro: {0}", results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count().ToString("N0")))
            output.AppendLine(String.Format("Number of documents not found in Document Pro: {0}", results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")))
            ' The print-queue and receipt counts filter only on their own flag, not on
            ' WasFoundInSystemOrSource. One document can therefore appear in both lines.
            output.AppendLine(String.Format("Number of documents in the public print queue ({0} deleted): {1}", If(args.IsValidating, "that would not be ", "not "), results.Documents.Where(Function(item) item.IsAssociatedWithPrintQueue).Count().ToString("N0")))
            output.AppendLine(String.Format("Number of documents associated with receipts ({0} deleted): {1}", If(args.IsValidating, "that would not be ", "not "), results.Documents.Where(Function(item) item.IsAssociatedWithReceipt).Count().ToString("N0")))
            ' A document counts as deleted only if it was found and is also flagged as deleted or
            ' due for deletion.
            output.AppendLine(String.Format("Number of documents {0}deleted: {1}", If(args.IsValidating, "that would be ", String.Empty), results.Documents.Where(Function(item) item.WasFoundInSystemOrSource AndAlso item.WasOrWillBeDeleted).Count().ToString("N0")))
            ' Database images are the sum of images found and not found on disk. A document with 3
            ' found and 1 missing adds 4 here, 3 to the next line and 1 to the one after.
            output.AppendLine(String.Format("Number of images found in database: {0}", results.Documents.Sum(Function(doc) doc.ImagesFoundOnDisk.Count + doc.ImagesNotFoundOnDisk.Count).ToString("N0")))
            output.AppendLine(String.Format("Number of images found on disk: {0}", results.Documents.Sum(Function(doc) doc.ImagesFoundOnDisk.Count).ToString("N0")))
            output.AppendLine(String.Format("Number of images not found on disk: {0}", results.Documents.Sum(Function(doc) doc.ImagesNotFoundOnDisk.Count).ToString("N0")))
            ' Database and disk deletions are summed separately, so the two numbers can differ
            ' when some images were missing from disk.
            output.AppendLine(String.Format("Number of images {0}deleted from database: {1}", If(args.IsValidating, "that will be ", String.Empty), results.Documents.Sum(Function(doc) doc.ImagesDeletedFromDatabase.Count).ToString("N0")))
            output.AppendLine(String.Format("Number of images {0}deleted from disk: {1}", If(args.IsValidating, "that will be ", String.Empty), results.Documents.Sum(Function(doc) doc.ImagesDeletedFromDisk.Count).ToString("N0")))

            ' Deletion errors can only occur when files are really removed, so this line is left
            ' out of validation runs.
            If Not args.IsValidating Then
                output.AppendLine(String.Format("Number of images that could not be deleted from disk due to errors: {0}", results.Documents.Sum(Function(doc2) doc2.ImagesErrorWhileDeleting.Count).ToString("N0")))
            End If
        End If

        ' Creates the file, or replaces it if a file with the same name is already there.
        File.WriteAllText(writePath, output.ToString())
    End Sub

End Class
