' Writes a plain-text report of documents that a data integration run did not find, create, update
' or delete. The report goes into the shared output folder, with a name picked from the wizard's
' step choices and the run's start time. For delete runs, the whole report is built here, listing
' not-deleted document numbers by reason. For every other choice, a header and count are put in
' front of whatever that file already holds.
Imports System.IO
Imports System.Text
Imports DocuProCommon.Core.Extensions
Imports DocuProCommon.Enums
Imports MoreLinq
Imports System.Text.RegularExpressions
Imports DocuProCommon.Arguments
Imports DocuProCommon.POCO
Imports DocuProCommon.Core.Attributes

Partial Public Class DataIntegrationProcessor
	''' <summary>
	''' Does nothing unless the results contain at least one problem document. The wizard's
	''' Step2Choice drives both the file name and the wording of the count line.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TriggersDatabaseOrFileSystemInteractions)>
	Private Sub _WriteDataNotFoundDocumentsResults(args As DataIntegrationWizardDataArgs, results As DataIntegrationWorkerReadFileResults)
		' When either value is Nothing, no file is touched and no exception is raised.
		If _wizardData IsNot Nothing AndAlso results IsNot Nothing Then
			' A report is written when at least one document was not found in the system or
			' source, or, for delete, when at least one document is not deleted.
			If results.Documents.Any(Function(item) Not item.WasFoundInSystemOrSource) OrElse (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartDeleteData AndAlso results.Documents.Any(Function(item) Not item.WasOrWillBeDeleted)) Then
				' Stays empty when Step2Choice matches none of the four branches. The non-delete
				' path below then skips the write.
				Dim fileName As String = String.Empty
				If (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartCreateData) Then
					If (_wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages) Then
						' The yyyyMMddHHmmss stamp is a 14-digit value taken from StartTime. Every
						' report from one run therefore shares the same suffix.
						fileName = $"{data_and_images_validate_docs_not_found_file_name}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
					Else
						fileName = $"{data_validate_docs_not_found_file_name}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
					End If
				ElseIf (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartCreateBaseline) Then
					If (_wizardData.Step1Choice = DataIntegrationWizardStep1Choice.DataAndImages) Then
						' Validation runs get their own base names, so a dry run never targets the
						' same file as a real run started at the same second.
						fileName = $"{If(args.IsValidating, data_and_images_validate_docs_created_file_name, data_and_images_docs_created_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
					Else
						fileName = $"{If(args.IsValidating, data_validate_docs_created_file_name, data_docs_created_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
					End If
				ElseIf (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartUpdateData) Then
					fileName = $"{If(args.IsValidating, data_validate_docs_not_updated_file_name, data_docs_not_updated_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
				ElseIf (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartDeleteData) Then
					fileName = $"{If(args.IsValidating, data_validate_docs_not_deleted_file_name, data_docs_not_deleted_file_name)}_{StartTime.ToString("yyyyMMddHHmmss")}.txt"
				End If
				Dim filePath As String = Path.Combine(_wizardData.SharedSettings.OutputFileFolder, fileName)
				Dim builder = New StringBuilder()
				' The lazy pattern strips each markup tag on its own. For example, "<b>Title</b>"
				' becomes "Title" rather than losing the text between the tags.
				Dim preText As String = Regex.Replace(GetFormattedReviewText(args.BaseTitle, args.SecondaryTitle, args.ConnectionText, True), "<.*?>", String.Empty)
				builder.AppendLine(preText)
				If (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartCreateData) Then
					' N0 adds group separators and no decimals, so 1234 missing documents prints
					' as "1,234" under an English culture.
					builder.AppendLine($"Number of documents not found in Document Pro: {results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")}")
				ElseIf (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartCreateBaseline) Then
					builder.AppendLine($"Number of documents {If(args.IsValidating, "that would be ", String.Empty)}created: {results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")}")
				ElseIf (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartUpdateData) Then
					' The update count is still based on WasFoundInSystemOrSource, the same flag
					' used for create counts.
					builder.AppendLine($"Number of documents {If(args.IsValidating, "that would not be ", "not ")}updated: {results.Documents.Where(Function(item) Not item.WasFoundInSystemOrSource).Count().ToString("N0")}")
				ElseIf (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartDeleteData) Then
					builder.AppendLine($"Number of documents that will not be deleted: {results.Documents.Where(Function(item) Not item.WasOrWillBeDeleted).Count().ToString("N0")}")
				End If
				builder.AppendLine()
				If (_wizardData.Step2Choice = DataIntegrationWizardStep2Choice.StartDeleteData) Then
					builder.AppendLine($"Documents Associated With Receipts: {results.Documents.Where(Function(doc) Not doc.WasOrWillBeDeleted AndAlso doc.IsAssociatedWithReceipt).Count().ToString("N0")}")
					' These sections can overlap. A not-deleted document linked to both a receipt
					' and the print queue is listed in both, while one failing for some other
					' reason appears in none.
					For Each document In results.Documents.Where(Function(doc) Not doc.WasOrWillBeDeleted AndAlso doc.IsAssociatedWithReceipt).ToList
						builder.AppendLine(document.DocumentNumber)
					Next
					builder.AppendLine()
					builder.AppendLine($"Documents Associated With Public Print Queue: {results.Documents.Where(Function(doc) Not doc.WasOrWillBeDeleted AndAlso doc.IsAssociatedWithPrintQueue).Count().ToString("N0")}")
					For Each document In results.Documents.Where(Function(doc) Not doc.WasOrWillBeDeleted AndAlso doc.IsAssociatedWithPrintQueue).ToList
						builder.AppendLine(document.DocumentNumber)
					Next
					builder.AppendLine()
					builder.AppendLine($"Documents Not Found In Document Pro: {results.Documents.Where(Function(doc) Not doc.WasOrWillBeDeleted AndAlso Not doc.WasFoundInSystemOrSource).Count().ToString("N0")}")
					For Each document In results.Documents.Where(Function(doc) Not doc.WasOrWillBeDeleted AndAlso Not doc.WasFoundInSystemOrSource).ToList
						builder.AppendLine(document.DocumentNumber)
					Next
					' The delete report replaces any existing file at this path.
					File.WriteAllText(filePath, builder.ToString)
				ElseIf Not String.IsNullOrEmpty(fileName) Then
					' The header is placed in front of the file's current text. File.ReadAllText
					' throws if the file does not already exist at filePath.
					Dim contents As String = File.ReadAllText(filePath)
					File.WriteAllText(filePath, builder.ToString & contents)
				End If
			End If
		End If
	End Sub
End Class
