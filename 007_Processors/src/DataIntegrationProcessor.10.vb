' Writes plain-text reports of a data integration run into the shared output folder, one for
' subdivisions added and one for documents found, updated or deleted. Each report name is chosen
' from the wizard's step 2 choice, its step 1 choice and whether the run is only validating, then
' stamped with StartTime. Both reports open with the review title stripped of markup, then counts,
' then a detail list. The subdivision report always replaces its file, while the document report
' replaces it only for deletions and otherwise prepends its header to a file that must already
' exist.
Imports System.Text.RegularExpressions
Imports DocuProCommon
Imports DocuProCommon.Arguments
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO

Partial Public Class DataIntegrationProcessor

#Region " Constants "
#End Region

#Region " Private Properties "
#End Region

#Region " Protected Methods "
#Region " Private Methods "

    Private Sub _WriteDataAddedSubdivisionsResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        ' Without wizard settings or read results there is no folder or data to report, so nothing
        ' is written.
        If _wizardData Is Nothing OrElse results Is Nothing Then Return

        Dim outputFileName = String.Empty
        ' The name encodes mode and validation, and the "yyyyMMddHHmmss" stamp gives 14 digits to
        ' the second, so runs started in the same second map to the same file.
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeOnly Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                outputFileName = $"data_and_images_analyze_added_subdivisions_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Else
                outputFileName = $"data_analyze_added_subdivisions_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocuments Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                outputFileName = $"{If(args.IsValidating, "data_and_images_create_validate_added_subdivisions", "data_and_images_create_added_subdivisions")}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Else
                outputFileName = $"{If(args.IsValidating, "data_create_validate_added_subdivisions", "data_create_added_subdivisions")}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocuments Then
            outputFileName = $"{If(args.IsValidating, "data_update_validate_added_subdivisions", "data_update_added_subdivisions")}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        End If

        ' Path.Combine joins the folder and name, adding a separator only when the folder lacks
        ' one.
        Dim outputFile = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, outputFileName)

        Dim sb As New Text.StringBuilder()
        ' The lazy pattern "<.*?>" removes each tag on its own, so "<b>Title</b> for <i>Data</i>"
        ' becomes "Title for Data". A greedy ".*" would instead drop everything from the first "<"
        ' to the last ">".
        Dim formattedTitle = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
        sb.AppendLine(formattedTitle)

        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeOnly Then
            ' "N0" groups thousands with no decimals in the current culture, so 1234 prints as
            ' "1,234" under en-US.
            sb.AppendLine($"Number of subdivisions that would be added: {results.AddedSubdivisions.Count.ToString("N0")}")
        Else
            ' A validating run writes "that would be created", a real run just "created", so one
            ' template serves both.
            sb.AppendLine($"Number of subdivisions {If(args.IsValidating, "that would be ", "")}created: {results.AddedSubdivisions.Count.ToString("N0")}")
        End If

        sb.AppendLine()
        ' Names are listed in ascending default string order, not in the order they were read.
        For Each item In results.AddedSubdivisions.OrderBy(Function(item2) item2)
            sb.AppendLine(item)
        Next

        ' WriteAllText creates the file or overwrites any existing one.
        IO.File.WriteAllText(outputFile, sb.ToString())
    End Sub

    <Core.Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.UsesEnvironment)>
    Private Sub _WriteDataFoundDocumentsResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
        ' No report is produced unless at least one document was flagged as found in the system or
        ' source.
        If _wizardData Is Nothing OrElse results Is Nothing OrElse Not results.Documents.Any(Function(item) item.WasFoundInSystemOrSource) Then Return

        Dim outputFileName = String.Empty
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeOnly Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                ' Base names come from class fields and get the same timestamp suffix as the
                ' subdivision report.
                outputFileName = $"{data_and_images_analyze_docs_found_file_name}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Else
                outputFileName = $"{data_analyze_docs_found_file_name}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocuments Then
            If _wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages Then
                outputFileName = $"{If(args.IsValidating, data_and_images_validate_docs_not_created_file_name, data_and_images_docs_not_created_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            Else
                outputFileName = $"{If(args.IsValidating, data_validate_docs_not_created_file_name, data_docs_not_created_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
            End If
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocuments Then
            outputFileName = $"{If(args.IsValidating, data_validate_docs_updated_file_name, data_docs_updated_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.DeleteExistingDocuments Then
            outputFileName = $"{If(args.IsValidating, data_validate_docs_deleted_file_name, data_docs_deleted_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
        End If

        Dim outputFile = IO.Path.Combine(_wizardData.SharedSettings.OutputFileFolder, outputFileName)

        Dim sb As New Text.StringBuilder()
        Dim formattedTitle = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
        sb.AppendLine(formattedTitle)

        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.AnalyzeOnly Then
            ' The count uses the same predicate as the guard above, so for these modes it is at
            ' least 1.
            sb.AppendLine($"Number of documents found in Document Pro: {results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count.ToString("N0")}")
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.CreateNewDocuments Then
            sb.AppendLine($"Number of documents {If(args.IsValidating, "that would not be ", "not ")}created: {results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count.ToString("N0")}")
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.UpdateExistingDocuments Then
            sb.AppendLine($"Number of documents {If(args.IsValidating, "that would be ", String.Empty)}updated: {results.Documents.Where(Function(item) item.WasFoundInSystemOrSource).Count.ToString("N0")}")
        ElseIf _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.DeleteExistingDocuments Then
            ' The delete count uses WasOrWillBeDeleted rather than the found flag used by the
            ' other modes.
            sb.AppendLine($"Number of documents {If(args.IsValidating, "that would be ", String.Empty)}deleted: {results.Documents.Where(Function(item) item.WasOrWillBeDeleted).Count.ToString("N0")}")

            ' Images known to the database are those found plus those missing on disk, summed over
            ' documents. A document with 3 found and 1 missing plus one with 2 found and 0 missing
            ' gives 6 in the database, 5 on disk and 1 not on disk.
            sb.AppendLine($"Number of images found in database: {results.Documents.Sum(Function(doc) doc.ImagesFoundOnDisk.Count + doc.ImagesNotFoundOnDisk.Count).ToString("N0")}")
            sb.AppendLine($"Number of images found on disk: {results.Documents.Sum(Function(doc) doc.ImagesFoundOnDisk.Count).ToString("N0")}")
            sb.AppendLine($"Number of images not found on disk: {results.Documents.Sum(Function(doc) doc.ImagesNotFoundOnDisk.Count).ToString("N0")}")

            ' Validation only predicts removals, so these lines switch to "that will be" wording.
            sb.AppendLine($"Number of images {If(args.IsValidating, "that will be ", String.Empty)}deleted from database: {results.Documents.Sum(Function(doc) doc.ImagesDeletedFromDatabase.Count).ToString("N0")}")
            sb.AppendLine($"Number of images {If(args.IsValidating, "that will be ", String.Empty)}deleted from disk: {results.Documents.Sum(Function(doc) doc.ImagesDeletedFromDisk.Count).ToString("N0")}")

            ' Deletion errors exist only after a real run, so a validating report omits this line.
            If Not args.IsValidating Then sb.AppendLine($"Number of images that could not be deleted from disk due to errors: {results.Documents.Sum(Function(doc2) doc2.ImagesErrorWhileDeleting.Count).ToString("N0")}")
        End If

        sb.AppendLine()
        If _wizardData.Step2Choice = DataIntegrationWizardStep2Choice.DeleteExistingDocuments Then
            ' Only deleted or to-be-deleted documents are listed, each number followed by its
            ' indented problem sections.
            For Each doc In results.Documents.Where(Function(doc2) doc2.WasOrWillBeDeleted).ToList()
                sb.AppendLine(doc.DocumentNumber)

                ' A section heading is written only when it has entries, so documents without
                ' problems show just their number.
                If doc.ImagesNotFoundOnDisk.Any() Then
                    sb.AppendLine("    Images Not Found On Disk:")
                    sb.AppendLine()

                    For Each item In doc.ImagesNotFoundOnDisk
                        sb.AppendLine($"        {item}")
                    Next
                End If

                If doc.ImagesErrorWhileDeleting.Any() Then
                    sb.AppendLine("    Images Not Deleted From Disk Due To Error Deleting:")
                    sb.AppendLine()

                    For Each item In doc.ImagesErrorWhileDeleting
                        sb.AppendLine($"        {item}")
                    Next
                End If
            Next

            ' Delete reports overwrite any existing file of the same name.
            IO.File.WriteAllText(outputFile, sb.ToString())
        Else
            ' For the other modes the file must already exist, since ReadAllText throws
            ' FileNotFoundException otherwise. The new title and counts are placed before its
            ' existing contents.
            Dim fileContents = IO.File.ReadAllText(outputFile)

            IO.File.WriteAllText(outputFile, sb.ToString() & fileContents)
        End If
    End Sub

#End Region
#End Region
End Class
