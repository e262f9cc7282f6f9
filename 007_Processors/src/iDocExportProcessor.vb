Imports DocuProCommon.iDocSync
Imports DocuProCommon.Criteria
Imports SoldaZa.DAL
Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports DocuProCommon.Core.Extensions
Imports System.ServiceModel
Imports DocuProCommon.Entities
Imports System.Windows.Forms
Imports DocuProCommon.Core.Factories
Imports Ionic.Zip
Imports System.Threading
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Extensions
Imports DocuProSecUtil
Imports NTPClient

Public Class iDocExportProcessor
#Region "State"
    ''' <summary>
    ''' Nothing when the processor is built with the parameterless constructor; the Lazy DAL
    ''' factories read it only on first use, after a constructor has already set it.
    ''' </summary>
    Private ReadOnly _connectionString As String
    ''' <summary>
    ''' Neither DAL is constructed until its Value is first read, so creating the processor opens
    ''' nothing until a data call is made.
    ''' </summary>
    Private _optionsDal As Lazy(Of OptionsDal)
    Private _iDocSyncDal As Lazy(Of iDocExportDal)
    ''' <summary>
    ''' Cached name of the current export log, read from the temp_log_filename option the first time
    ''' a current-log write or truncation needs it and kept for the processor's lifetime.
    ''' </summary>
    Private _currentLogFileName As String
	''' <summary>
	''' Copied from criteria.DebugMode at the start of DoExport and used by helpers that receive no
	''' criteria; false until then, and set back to false if a debug log write fails.
	''' </summary>
	Private _debugMode As Boolean

#End Region
#Region "Constants"
    ''' <summary>
    ''' The four summary files are written into criteria.BaseExportFolder beside the per-document
    ''' XML files, so they are part of the zip uploaded by FTP.
    ''' </summary>
    Private Const stats_file_name As String = "stats.xml"
    Private Const government_lots_file_name As String = "gov_lots.xml"
    Private Const instruments_file_name As String = "instruments.xml"
    Private Const removals_file_name As String = "removals.xml"
    ''' <summary>
    ''' Used when temp_log_filename is blank. This log is truncated at the start of each run, while
    ''' SyncLog.txt only grows; all three logs live in the assembly's folder, not the export folder.
    ''' </summary>
    Private Const default_current_export_log_file_name As String = "CurrentExportLog.txt"
	Private Const default_debug_export_log_file_name As String = "DebugLog.txt"
	Private Const log_file_name As String = "SyncLog.txt"
    ''' <summary>
    ''' Read once per process from the SyncTimeServer app setting, falling back to a fixed host when
    ''' the setting is absent; only CurrentDateTime uses it.
    ''' </summary>
    Private Shared ReadOnly time_server As String = If(System.Configuration.ConfigurationManager.AppSettings("SyncTimeServer"), "tick.usno.navy.mil")

#End Region
#Region "Constructors"
	''' <summary>
	''' Leaves _connectionString as Nothing, so both DALs use their parameterless constructors.
	''' _debugMode is still false here, so the debug writes inside _InitializeEventLog produce
	''' nothing.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)> 
    Public Sub New()
        _InitializeDals()
        _InitializeEventLog()
	End Sub

	''' <summary>
	''' The connection string is stored before _InitializeDals runs; the Lazy factories and every
	''' UtilitiesProcessor created later in this class receive the same string.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)> 
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
		_InitializeEventLog()
	End Sub

#End Region
#Region "Properties"
	''' <summary>
	''' Queries the time server on every read with a new client and falls back to the local clock on
	''' any exception. Each read is a separate query, so two reads in a row can return slightly
	''' different times; every timestamp in error and log messages comes from here.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)> 
	Public ReadOnly Property CurrentDateTime As Date
		Get
			Try
				Dim ntp As New NTPClient.NTPClient(time_server)

				ntp.Connect(False)

				Return ntp.TransmitTimestamp
			Catch ex As Exception
				'server is likely down, return system time
				Return Now
			End Try

		End Get
	End Property

#End Region
#Region "Public Functions"
	''' <summary>
	''' Delegates straight to the export DAL; the debug line is written only if an earlier DoExport
	''' on this instance turned debug mode on.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DATA_FUNCTION)> 
    Public Function DoesCustomerHaveiDocSyncHistory(customerId As Integer) As Boolean
		WriteToDebugLog("Entering DoesCustomerHaveiDocSyncHistory", _debugMode)
		Return _iDocSyncDal.Value.DoesCustomerHaveiDocSyncHistory(customerId)
	End Function


	''' <summary>
	''' Runs one export and returns its results; callers inspect Errors, because most steps record
	''' failures there instead of throwing. When errors exist, later steps are skipped and the
	''' collected errors are written to both logs; the last-sync option is updated only when the
	''' whole run, including FTP, finished without errors.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Public Function DoExport(criteria As iDocExportCriteria) As iDocExportResults
        ' Must come first so that helpers reading _debugMode log with this run's setting.
        _debugMode = criteria.DebugMode
		WriteToDebugLog("Entering main DoExport Function in Processor", criteria.DebugMode)

		Dim lastSyncTime As Date
		Dim result As New iDocExportResults
		Dim resourcePath As String = String.Empty
		Dim documentIDs As New List(Of Integer)

		Try
			WriteToDebugLog("Getting & Setting Resource Path", criteria.DebugMode)
			' A blank resource_path is recorded as an error rather than thrown, and it stops the
			' whole run, because document loading and image paths both depend on it.
			resourcePath = _optionsDal.Value.GetOptionValue(New OptionCriteria() With {.OptionKey = "resource_path"})
			If String.IsNullOrWhiteSpace(resourcePath) Then
				result.Errors.Add(String.Format("{0}: Unable to export: Resource path is not set in DocuPro.", CurrentDateTime.ToString()))
			End If
			WriteToDebugLog("Done Setting Resource Path", criteria.DebugMode)
		Catch exception As Exception
			WriteToDebugLog(String.Format("Error: {0}", exception.ToString), criteria.DebugMode)
			result.Errors.Add(exception.ToString())
		End Try

        If Not result.Errors.Any Then 
			Dim documents As List(Of Document)
			Dim documentsExported As Integer

			Try
				WriteToDebugLog("Getting document IDs to Export", criteria.DebugMode)
				' The DAL selects new and changed IDs from the criteria. If it throws, documentIDs
				' stays the empty list created above and the recorded error skips the document
				' loop.
				documentIDs = _iDocSyncDal.Value.GetNewAndChangedDocumentIdsForiDocExport(criteria)
				WriteToDebugLog("Done Getting document IDs to Export", criteria.DebugMode)
				' The Date kept here goes into stats.xml, while the string on the next line, in
				' M/d/yyyy h:mm:ss tt form, is later saved as the last-sync option; they come from
				' two separate time queries and can differ slightly.
				lastSyncTime = CurrentDateTime
				result.LastSyncTime = CurrentDateTime.ToString("M/d/yyyy h:mm:ss tt")
			Catch exception As Exception
				WriteToDebugLog(String.Format("Error: {0}", exception.ToString), criteria.DebugMode)
				result.Errors.Add(String.Format("{0}: Unable to export: Encountered an error retrieving document data.", CurrentDateTime.ToString()))
			End Try

			WriteToDebugLog("Initializing Export Directory", criteria.DebugMode)
			' Runs even when ID retrieval failed. It creates the folder or deletes the files left
			' at its top level, so old top-level files from an earlier run are not exported again.
			_InitializeExportDirectory(criteria, result)
			WriteToDebugLog("Done Initializing Export Directory", criteria.DebugMode)

			If Not result.Errors.Any Then

				' A Nothing or empty ID list skips straight to the summary files, so a run with no
				' changes still writes stats, instruments, government lots and removals.
				If documentIDs IsNot Nothing AndAlso documentIDs.Any Then
					Dim tempList As New List(Of Integer)
					Dim documentIDsCount As Integer = documentIDs.Count
					Dim currentCount As Integer = 0
					Dim documentShorList As List(Of Integer)

					' Works on a copy so that documentIDs keeps every ID while batches are removed
					' from the front of tempList.
					tempList.AddRange(documentIDs)

					WriteToDebugLog("Iterating documents...", criteria.DebugMode)
					' Batches hold at most 1000 IDs: 2,500 IDs give batches of 1000, 1000 and 500,
					' with currentCount reaching 1000, 2000 and 2500 before the loop ends. Each
					' batch's documents are loaded, written and have their images copied before
					' the next batch is fetched.
					While currentCount < documentIDsCount
						Try
							documentShorList = tempList.Take(1000).ToList
							currentCount = currentCount + documentShorList.Count

							' Removes exactly the IDs just taken, so the next Take starts at the
							' first unprocessed ID.
							tempList.RemoveRange(0, documentShorList.Count)

							WriteToDebugLog("Getting document results from IDs", criteria.DebugMode)
							documents = _iDocSyncDal.Value.GetDocumentsForiDocSync(documentShorList, resourcePath)
							WriteToDebugLog("Done Getting document results from IDs", criteria.DebugMode)
						Catch exception As Exception
							WriteToDebugLog(String.Format("Error: {0}", exception.ToString), criteria.DebugMode)
							result.Errors.Add(String.Format("{0}: Unable to export: Encountered the following error retrieving document data.", CurrentDateTime.ToString))
							' Leaves with the error recorded; the remaining batches are not
							' attempted.
							Exit While
						End Try

						' documents is only read after a successful fetch, because a failed fetch
						' exits the loop above. An empty batch, or an error left by an earlier
						' batch's writes, skips this batch, but the loop still fetches the
						' remaining batches.
						If Not result.Errors.Any AndAlso documents.Any() Then
							' The returned count is the number of XML files written; images are
							' copied only if every XML file in the batch was written.
							documentsExported = documentsExported + _GenerateDocumentXMLFiles(criteria, documents, result)

							If Not result.Errors.Any Then
								_CopyImages(criteria, documents, resourcePath, result)
							End If

						Else
							WriteToDebugLog("Quitting - errors encountered above", criteria.DebugMode)
						End If

					End While

					WriteToDebugLog("Done iterating documents...", criteria.DebugMode)

				End If

				' The four summary files are written in this order, and none of these calls checks
				' Errors, so one failing file does not stop the others. _WriteRemovals receives
				' the previous sync time from the criteria, not the new one taken above.
				If Not result.Errors.Any Then

					WriteToDebugLog("Writing Stats", criteria.DebugMode)
					_WriteStats(lastSyncTime, criteria.BaseExportFolder, result)
					WriteToDebugLog("Done Writing Stats", criteria.DebugMode)

					WriteToDebugLog("Writing Instruments", criteria.DebugMode)
					_WriteInstruments(criteria.BaseExportFolder, result)
					WriteToDebugLog("Done Writing Instruments", criteria.DebugMode)

					WriteToDebugLog("Writing Government Lots", criteria.DebugMode)
					_WriteGovernmentLots(criteria.BaseExportFolder, result)
					WriteToDebugLog("Done Writing Government Lots", criteria.DebugMode)

					WriteToDebugLog("Writing Removals", criteria.DebugMode)
					_WriteRemovals(criteria.BaseExportFolder, criteria.LastSyncDateTime, result)
					WriteToDebugLog("Done Writing Removals", criteria.DebugMode)
				Else
					WriteToDebugLog("Writing Errors To Logs", criteria.DebugMode)
					_WriteErrorsToLogs(result)
					WriteToDebugLog("Done Writing Errors To Logs", criteria.DebugMode)
				End If

				' Set even when the run failed, so callers see how many XML files were written
				' before the failure.
				result.ExportedDocumentCount = documentsExported

				' Uploads only when FTPExport is on and nothing has failed so far. _FTPDocuments
				' returns its own error list instead of adding to result directly.
				If Not result.Errors.Any AndAlso criteria.FTPExport Then

					WriteToDebugLog("Beginning FTP Export", criteria.DebugMode)
					Try
						Dim ftpErrors As List(Of String) = _FTPDocuments(criteria, result)

						If ftpErrors.Any() Then
							result.Errors.AddRange(ftpErrors)
							' Errors was empty before AddRange, so the block logged here holds
							' only the FTP messages.
							_WriteErrorsToLogs(result)
						End If

						WriteToDebugLog("Completed FTP Export", criteria.DebugMode)
					Catch exception As Exception
						' An exception escaping _FTPDocuments is recorded and written to both logs
						' after a blank separator line.
						Dim message As String = String.Format("{0}: Error occurred during FTP process: {1}", CurrentDateTime.ToString(), exception.ToString)
						result.Errors.Add(message)
						WriteToDebugLog(message, criteria.DebugMode)

						WriteToDebugLog("Writing errors to logs", criteria.DebugMode)
						_WriteToFullLog(String.Empty, result)
						_WriteToCurrentExportLog(String.Empty, result)
						_WriteToFullLog(message, result)
						_WriteToCurrentExportLog(message, result)
						WriteToDebugLog("Done Writing errors to logs", criteria.DebugMode)
					End Try
				Else
					WriteToDebugLog("Quitting - errors encountered above", criteria.DebugMode)
				End If

				' Final logging and the last-sync update happen only after a fully clean run, so a
				' failed run leaves the stored last-sync option as it was.
				If Not result.Errors.Any Then

					WriteToDebugLog("Performing final export logging", criteria.DebugMode)
					_PerformFinalExportLogging(result)
					WriteToDebugLog("Done Performing final export logging", criteria.DebugMode)

					WriteToDebugLog("Updating last sync date option", criteria.DebugMode)
					' The key depends on the subset being exported, so each subset keeps its own
					' last-sync time: a SubsetToExport that formats as X gives the key
					' last_X_sync.
					Dim syncOptionName As String = String.Format("last_{0}_sync", criteria.SubsetToExport)

                    ' A new UtilitiesProcessor with the same connection string writes the option;
                    ' the value is the formatted string from result.LastSyncTime.
                    Call New UtilitiesProcessor(_connectionString).SetOption(New OptionCriteria() With {.OptionKey = syncOptionName, .OptionValue = result.LastSyncTime})
					WriteToDebugLog("Done Updating last sync date option", criteria.DebugMode)
				End If
			Else
				WriteToDebugLog("Quitting - errors encountered above", criteria.DebugMode)
				'export abondoned due to errors, write to logs
				Dim messageBuilder As New StringBuilder

				messageBuilder.AppendLine("The following errors occurred: ")
				messageBuilder.AppendLine()

                For Each errorMessage In result.Errors
                    messageBuilder.AppendLine(errorMessage)
                Next

				_WriteToFullLog(messageBuilder.ToString(), result)
				_WriteToCurrentExportLog(messageBuilder.ToString(), result)
			End If
		Else
			WriteToDebugLog("Quitting - errors encountered above", criteria.DebugMode)
			Dim messageBuilder As New StringBuilder

			messageBuilder.AppendLine("The following errors occurred: ")
			messageBuilder.AppendLine()

			For Each errorMessage In result.Errors
				messageBuilder.AppendLine(errorMessage)
			Next

			_WriteToFullLog(messageBuilder.ToString(), result)
			_WriteToCurrentExportLog(messageBuilder.ToString(), result)
		End If

        WriteToDebugLog("Leaving main DoExport Function in Processor", criteria.DebugMode)
		Return result
	End Function

	''' <summary>
	''' Writes the begin line to the cumulative log, then truncates the current export log and
	''' writes the same line there, so the current log starts with this run's begin line. DoExport
	''' does not call this itself.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Public Sub PerformInitialExportLogging()
        WriteToDebugLog("Entering PerformInitialExportLogging", _debugMode)

        Dim logMessage As String = String.Format("{0}: Beginning export", CurrentDateTime.ToString)

        _WriteToFullLog(logMessage)
        _StartNewCurrentFileLog()
        _WriteToCurrentExportLog(logMessage)
		WriteToDebugLog("Leaving PerformInitialExportLogging", _debugMode)
	End Sub

	''' <summary>
	''' Checks the filter and the file path before an export and returns the problems without
	''' throwing. The filter must be one of none, validated or archive. Any errors are also written
	''' to both logs.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>  
    Public Function PerformInitialExportValidation(filter As String, filePath As String) As iDocExportResults
		WriteToDebugLog("Entering PerformInitialExportValidation", _debugMode)

		Dim result As New iDocExportResults

		If String.IsNullOrWhiteSpace(filter) OrElse (Not filter.Equals("none", StringComparison.OrdinalIgnoreCase) AndAlso Not filter.Equals("archive", StringComparison.OrdinalIgnoreCase) AndAlso Not filter.Equals("validated")) Then
			result.Errors.Add("Unable to Export: The 'Filter' parameter is not set to one of the valid options of ""none"", ""validated"" or ""archive"".")
		End If

		' A whitespace-only path counts as unset, the same as Nothing.
		If String.IsNullOrWhiteSpace(filePath) Then
			result.Errors.Add("Unable to Export: The 'File Path' property is not set.")
		End If

		If result.Errors.Any Then
			_WriteErrorsToLogs(result)
		End If

		WriteToDebugLog("Leaving PerformInitialExportValidation", _debugMode)
		Return result

	End Function

    ''' <summary>
    ''' An Id of 0 marks a new notification: it is inserted and the key returned by the DAL is
    ''' returned. Any other Id is updated in place and returned unchanged.
    ''' </summary>
    Public Function SaveIDocSyncNotification(notification As IDocSyncNotificationEntity) As Long
		WriteToDebugLog("Entering SaveIDocSyncNotification", _debugMode)
		Dim result As Long = notification.Id

		If (notification.Id = 0) Then
            result = _iDocSyncDal.Value.AddIDocSyncNotification(notification)
		Else
            _iDocSyncDal.Value.UpdateIDocSyncNotification(notification)
		End If

		WriteToDebugLog("Leaving SaveIDocSyncNotification", _debugMode)
		Return result
	End Function

	''' <summary>
	''' Writes only when isLoggingEnabled is true, registering the source under the Application log
	''' first if needed. Creating an event source generally needs administrative rights; any failure
	''' goes to the debug log and is swallowed, so event logging does not stop an export.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
	Public Sub WriteEventLog(message As String, entryType As EventLogEntryType, isLoggingEnabled As Boolean)
		WriteToDebugLog("Entering WriteEventLog", _debugMode)
		Try

			If isLoggingEnabled Then
				If EventLog.SourceExists("iDoc Export Plugin") = False Then
					EventLog.CreateEventSource("iDoc Export Plugin", "Application")
				End If

				EventLog.WriteEntry("iDoc Export Plugin", message, entryType)
			End If
		Catch ex As Exception
			WriteToDebugLog(String.Format("Error: {0}", ex.ToString), _debugMode)
		End Try

		WriteToDebugLog("Leaving WriteEventLog", _debugMode)
	End Sub

	''' <summary>
	''' Appends one timestamped line to DebugLog.txt when debugMode is true and skips
	''' whitespace-only messages. It uses the local clock rather than CurrentDateTime, so debug
	''' lines need no time-server query. If _GetLocalPath returns an empty string, Path.Combine
	''' yields just the file name, and the log is written to the process's current directory.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
	Public Sub WriteToDebugLog(message As String, debugMode As Boolean)
		Try
			If debugMode Then

				If Not String.IsNullOrWhiteSpace(message) Then
					Dim debugLogFilePath As String = Path.Combine(_GetLocalPath(), default_debug_export_log_file_name)
					Dim logEntryBuilder As New StringBuilder

					logEntryBuilder.AppendLine(String.Format("{0}: {1}", Now.ToString("yyyy-MM-dd HH:mm:ss tt"), message))

					File.AppendAllText(debugLogFilePath, logEntryBuilder.ToString)
				End If

			End If
		Catch ex As Exception
			' If the debug log cannot be written, debug logging is off until the next export sets
			' it again, and the error goes to the event log with logging forced on.
			_debugMode = False
			' Because _debugMode is already false, the debug calls inside WriteEventLog write
			' nothing, so WriteEventLog does not retry the same failing debug log file.
			WriteEventLog(String.Format("Error: {0}", ex.ToString), EventLogEntryType.Error, True)
		End Try
	End Sub
#End Region
#Region "Private Functions"
	''' <summary>
	''' Only wraps the factories; the choice between connection-string and parameterless DALs is
	''' made on first use.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)>
    Private Sub _InitializeDals()
        _iDocSyncDal = New Lazy(Of iDocExportDal)(Function() _LoadiDocSyncDal())
        _optionsDal = New Lazy(Of OptionsDal)(Function() _LoadOptionsDal())
    End Sub

	''' <summary>
	''' A blank connection string falls back to the DAL's parameterless constructor; otherwise the
	''' stored string is passed on.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)>
    Private Function _LoadiDocSyncDal() As iDocExportDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New iDocExportDal
        End If

        Return New iDocExportDal(_connectionString)
    End Function

	''' <summary>
	''' Makes the same connection-string choice as _LoadiDocSyncDal, for the options DAL.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)>
    Private Function _LoadOptionsDal() As OptionsDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New OptionsDal
        End If

        Return New OptionsDal(_connectionString)
    End Function

	''' <summary>
	''' Reads temp_log_filename through UtilitiesProcessor and falls back to CurrentExportLog.txt
	''' when it is blank. Callers invoke this only while _currentLogFileName is empty, so the option
	''' is read once per processor.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MISCELLANEOUS)>
    Private Sub _SetCurrentExportLogFileName()
		WriteToDebugLog("Entering _SetCurrentExportLogFileName", _debugMode)
		Dim utilitiesProcessor As New UtilitiesProcessor(_connectionString)

		Dim tempLogFileName As String = utilitiesProcessor.GetOption(New OptionCriteria With {.OptionKey = "temp_log_filename"})

        If String.IsNullOrWhiteSpace(tempLogFileName) Then
            tempLogFileName = default_current_export_log_file_name
        End If

        _currentLogFileName = tempLogFileName
		WriteToDebugLog("Leaving _SetCurrentExportLogFileName", _debugMode)
	End Sub

	''' <summary>
	''' Copies each document image from resourcePath\Images\RelativePath\Filename directly into
	''' BaseExportFolder, without RelativePath. Images that share a Filename therefore overwrite
	''' each other, because Copy is called with overwrite True. Copy errors are recorded per image
	''' and the loop continues, whereas XML generation stops at the first error.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
	Private Sub _CopyImages(criteria As iDocExportCriteria, documents As List(Of Document), resourcePath As String, exportResults As iDocExportResults)
		WriteToDebugLog("Entering _CopyImages", _debugMode)
		Dim copyImage As Boolean

		' Documents whose Images is Nothing are skipped; an empty Images list simply copies
		' nothing.
		For Each document In documents.Where(Function(item As Document) item.Images IsNot Nothing)
			For Each documentImage In document.Images
				copyImage = False
				Dim imageFilenameSource As String = Path.Combine(resourcePath, "Images", documentImage.RelativePath, documentImage.Filename)

                ' An image qualifies when there is no previous sync time, when the image has no
                ' LastModified, when it was modified at or after the last sync, or when the filter
                ' is All. For example, with a last sync at 10:00 and a filter other than All, an
                ' image modified at 09:59 is skipped and one modified at 10:00 is copied.
                If (Not criteria.LastSyncDateTime.HasValue OrElse Not documentImage.LastModified.HasValue OrElse documentImage.LastModified >= criteria.LastSyncDateTime.Value) OrElse criteria.FilterOption = iDocExportFilterOptions.All Then
                    If IO.File.Exists(imageFilenameSource) Then
                        copyImage = True
                    End If
                End If

                If copyImage Then
					' Images are copied only for a local export; when LocalExport is false,
					' copyImage has no effect.
					If criteria.LocalExport Then
						Dim imageFilenameDestine As String = Path.Combine(criteria.BaseExportFolder, documentImage.Filename)

						' A file deleted after this check surfaces as the FileNotFoundException
						' handled below.
						If File.Exists(imageFilenameSource) Then
							Try
								File.Copy(imageFilenameSource, imageFilenameDestine, True)
							Catch ex As UnauthorizedAccessException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: The user does not have the required permissions to copy the image."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As ArgumentNullException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: The source or destination is empty."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As ArgumentException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: The source or destination is empty or contains one or more invalid characters as defined by InvalidPathChars."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As PathTooLongException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: The specified path, file name or both exceed the system-defined maximum length (paths must be less than 248 characters and file names must be less than 260 characters)."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As DirectoryNotFoundException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: The path specified in the source or destination path cannot be found (for example, it is on a mapped drive that is not accessible)."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As FileNotFoundException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: Source file was not found."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As NotSupportedException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: Source filename or destination filename is in an invalid format."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							Catch ex As IOException
								Dim errorMessageTemplate As String = "{0}: Unable to copy image {1} to {2}: An IO error has occurred."
								Dim errorMessage As String = String.Format(errorMessageTemplate, CurrentDateTime.ToString, imageFilenameSource, imageFilenameDestine)

								WriteToDebugLog(errorMessage, criteria.DebugMode)
								exportResults.Errors.Add(errorMessage)
							End Try
						End If
					End If
				End If
			Next
		Next
		WriteToDebugLog("Leaving _CopyImages", _debugMode)
	End Sub

	''' <summary>
	''' Validates the FTP settings, zips the whole export folder, deletes everything except the
	''' archive files, then uploads each remaining file, retrying the full set after a pause if any
	''' upload fails. Returns the errors found; an empty list means every file of the final attempt
	''' was accepted and no attempt threw.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
	Private Function _FTPDocuments(criteria As iDocExportCriteria, ByRef exportResults As iDocExportResults) As List(Of String)
		WriteToDebugLog("Entering _FTPDocuments", _debugMode)
		Dim lastError As String
		Dim ftpErrors As New List(Of String)
		' Captured before zipping, so the size sum used for the Zip64 check covers the exported
		' files.
		Dim directory As New DirectoryInfo(criteria.BaseExportFolder)

        WriteToDebugLog("Validating FTP Settings", criteria.DebugMode)
        Dim settingsValidationErrors As List(Of String) = _ValidateFTPSettings(criteria)

        ftpErrors.AddRange(settingsValidationErrors)

		If Not ftpErrors.Any() Then
			WriteToDebugLog("Done validating FTP settings: Settings OK", criteria.DebugMode)

			Try
				WriteToDebugLog("Creating Zip File for FTP", criteria.DebugMode)
				' The name is built from the subset and the time-server clock: subset X at
				' 14:05:09 gives XExport_<yyyyMMdd>_140509.zip. The date part and the time part
				' come from two separate CurrentDateTime reads.
				Dim zipFileName As String = String.Format("{0}Export_{1}_{2}.zip", criteria.SubsetToExport, CurrentDateTime.Date.ToString("yyyyMMdd"), CurrentDateTime.ToString("HHmmss"))
				' The archive is saved inside the folder it zips; AddDirectory lists that folder's
				' files before Save creates the archive there.
				Dim zipFileLocation As String = Path.Combine(criteria.BaseExportFolder, zipFileName)

				Using zip As New ZipFile
					' The segment size is ArchiveSegmentSize times 1,000,000 bytes, so 50 gives
					' 50,000,000-byte segments. A split archive leaves .z01, .z02 and further
					' segment files next to the .zip.
					zip.MaxOutputSegmentSize = 1000000 * criteria.ArchiveSegmentSize
					' An empty in-archive path puts the files at the archive root rather than
					' under a folder name; subfolders are included.
					zip.AddDirectory(criteria.BaseExportFolder, String.Empty)

					' 65535 entries or 4 GB of files is the most a zip can hold without Zip64. Zip64
					' is only turned on past either, so smaller archives stay readable by tools
					' without Zip64 support.
					If zip.Entries.Count > 65535 OrElse directory.EnumerateFiles("*", SearchOption.AllDirectories).Sum(Function(fileInfo) fileInfo.Length) >= UInteger.MaxValue Then
						zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary
					Else
						zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.Never
					End If

					zip.Save(zipFileLocation)
				End Using

				WriteToDebugLog("Done creating Zip file for FTP", criteria.DebugMode)
			Catch exception As Exception
				WriteToDebugLog(String.Format("Error: {0}", exception.ToString), criteria.DebugMode)

				ftpErrors.Add(String.Format("{0}: Unable to transmit to the FTP site: Exception occurred compressing files into zip archive.", CurrentDateTime.ToString))
				_WriteToFullLog(String.Empty, exportResults)
				_WriteToCurrentExportLog(String.Empty, exportResults)
				lastError = String.Format("{0}: Error compressing files: {1}", CurrentDateTime.ToString(),
										  exception.ToString)
				_WriteToFullLog(lastError, exportResults)
				_WriteToCurrentExportLog(lastError, exportResults)
			End Try

			If Not ftpErrors.Any() Then
				WriteToDebugLog("Completed creating Zip File for FTP", criteria.DebugMode)

				WriteToDebugLog("Attempting to remove all files other than .zip file", criteria.DebugMode)
				' Keeps only files whose extension starts with .z, which are the .zip and its
				' segment files. The XML files and copied images are deleted so that only the
				' archive is uploaded; only the top level of the folder is cleared.
				For Each result In directory.EnumerateFiles.Where(Function(fileInfo) fileInfo.Extension.ToLower.StartsWith(".z", StringComparison.OrdinalIgnoreCase) = False)
					result.Delete()
				Next
				WriteToDebugLog("Successfully removed all files other than .zip file", criteria.DebugMode)

				Dim isSuccessful As Boolean
				Dim retryCount As Integer

				' retryCount starts at 0 and the test is <=, so an FTPRetryCount of 2 allows up to
				' three attempts, with a 15-minute sleep on the calling thread before the second
				' and third.
				While Not isSuccessful AndAlso retryCount <= criteria.FTPRetryCount
					WriteToDebugLog("Attempting to transmit to FTP site. Try: " & retryCount + 1, criteria.DebugMode)

					Try
						If retryCount > 0 Then
							Thread.Sleep(TimeSpan.FromMinutes(15))
						End If

						' Re-read on each attempt so that the upload list reflects the folder as
						' it is now.
						directory = New DirectoryInfo(criteria.BaseExportFolder)

						' Every attempt uploads all files again, including ones that a failed
						' attempt had already sent.
						For Each result In directory.GetFiles()
							WriteToDebugLog("Attempting to transmit the file " & result.Name & " via FTP.", criteria.DebugMode)
							Dim ftpExportFactory As AExternalFactory

							' Both factories receive the same credential: the trimmed user name
							' and password, and an address formed by appending RemoteFTPPath to
							' the trimmed host with no separator added, so host H and path /in/
							' give H/in/.
							If criteria.FTPTransferMode = FTPTransferMode.SFTP Then
								WriteToDebugLog("Setting up SFTP Export Factory", criteria.DebugMode)
								ftpExportFactory = New FileExportSFTPFactory(_connectionString, result.Name, New FTPCredential With {.Username = criteria.FTPUsername.Trim(),
																										.Password = criteria.FTPPassword.Trim(),
																											.Address = String.Format("{0}{1}", criteria.FTPHost.Trim(), criteria.RemoteFTPPath)})
								WriteToDebugLog("Done Setting up SFTP Export Factory", criteria.DebugMode)
							Else
								WriteToDebugLog("Setting up FTP Export Factory", criteria.DebugMode)
								ftpExportFactory = New ZipExportFTPFactory(_connectionString, result.Name, New FTPCredential With {.Username = criteria.FTPUsername.Trim(),
																										.Password = criteria.FTPPassword.Trim(),
												.Address = String.Format("{0}{1}", criteria.FTPHost.Trim(), criteria.RemoteFTPPath)})
								WriteToDebugLog("Done Setting up FTP Export Factory", criteria.DebugMode)
							End If

							WriteToDebugLog("Initializing FTP Memory Stream", criteria.DebugMode)
							' The whole file, which for a split archive is at most one segment, is
							' copied into memory before Send, so the segment size limits the
							' memory used per upload.
							Using memoryStream As New MemoryStream

								WriteToDebugLog("Initializing FTP File Stream", criteria.DebugMode)
								Using fileStream As New FileStream(result.FullName, FileMode.Open)
									WriteToDebugLog("Copying File Stream to Memory Stream", criteria.DebugMode)
									fileStream.CopyTo(memoryStream)
									WriteToDebugLog("Attempting to send...", criteria.DebugMode)
									Dim resultMessage As AExportResult = ftpExportFactory.Send(memoryStream, ExternalFactoryConversionType.None, FTPMode.Binary)
									isSuccessful = resultMessage.Successful

									' A send counts as failed when Successful is false, and also
									' when any error message comes back even though Successful is
									' true.
									If Not isSuccessful OrElse (resultMessage.ErrorMessages IsNot Nothing AndAlso resultMessage.ErrorMessages.Any()) Then
										isSuccessful = False
										Dim message As String = String.Format("{0}: Upload of {1} failed. {2}Error Message: {3}", CurrentDateTime.ToString(), result.Name, Environment.NewLine, resultMessage.Message)
										WriteToDebugLog(message, criteria.DebugMode)

										_WriteToFullLog(String.Empty, exportResults)
										_WriteToCurrentExportLog(String.Empty, exportResults)
										_WriteToFullLog(message, exportResults)
										_WriteToCurrentExportLog(message)
										_WriteToFullLog(String.Empty, exportResults)
										_WriteToCurrentExportLog(String.Empty, exportResults)
										' isSuccessful was forced to False above, so this line
										' always reports False.
										message = String.Format("{0}: Send Success Response From FTP Server: {1}", CurrentDateTime.ToString(), isSuccessful)

                                        _WriteToFullLog(message, exportResults)
                                        _WriteToCurrentExportLog(message, exportResults)

                                        If resultMessage.ErrorMessages IsNot Nothing Then
											message = String.Format("{0}: FTP Errors Collection Count: {1}", CurrentDateTime.ToString(), resultMessage.ErrorMessages.Count)
											WriteToDebugLog(message, criteria.DebugMode)

											_WriteToFullLog(String.Empty, exportResults)
											_WriteToCurrentExportLog(String.Empty, exportResults)
											_WriteToFullLog(message, exportResults)
											_WriteToCurrentExportLog(message, exportResults)

											For Each errorMessage In resultMessage.ErrorMessages
												isSuccessful = False
												message = String.Format("{0}: Error occurred transferring files: {1}: ", CurrentDateTime.ToString, errorMessage)
												WriteToDebugLog(message, criteria.DebugMode)

												_WriteToFullLog(String.Empty, exportResults)
												_WriteToFullLog(String.Empty, exportResults)
												_WriteToFullLog(message, exportResults)
												_WriteToCurrentExportLog(message, exportResults)
											Next
										End If

										' Abandons the remaining files of this attempt;
										' isSuccessful stays false, so the While loop retries if
										' attempts remain.
										Exit For
									Else
										Dim message As String = String.Format("{0}: Upload of {1} succeeded", CurrentDateTime.ToString, result.Name)
										WriteToDebugLog(message, criteria.DebugMode)
										_WriteToFullLog(String.Empty, exportResults)
										_WriteToFullLog(String.Empty, exportResults)
										_WriteToFullLog(message, exportResults)
										_WriteToCurrentExportLog(message, exportResults)
									End If
								End Using
							End Using
						Next
					Catch exception As Exception
						' Any exception ends this attempt, and its message stays in ftpErrors even
						' if a later attempt succeeds, so DoExport then treats the run as failed.
						' It is also sent to the event log when EnableLogging is on.
						Dim errorMessage As String = String.Format("{0}: Error sending file: {1}", CurrentDateTime.ToString, exception.ToString)
						WriteToDebugLog(String.Format("Error: {0}", errorMessage), criteria.DebugMode)
						ftpErrors.Add(errorMessage)
						WriteEventLog(errorMessage, EventLogEntryType.Error, criteria.EnableLogging)
						_WriteToFullLog(String.Empty, exportResults)
						_WriteToCurrentExportLog(String.Empty, exportResults)

						_WriteToFullLog(errorMessage, exportResults)
                        _WriteToCurrentExportLog(errorMessage, exportResults)
                    End Try

					retryCount = retryCount + 1
				End While

				' Reached after the last attempt. An empty export folder also ends here, because
				' isSuccessful is only set by a send.
				If Not isSuccessful Then
					ftpErrors.Add(String.Format("{0}: Unable to transmit to the FTP site: the upload failed.", CurrentDateTime.ToString))
				End If
			End If
		Else
			WriteToDebugLog("Done validating FTP settings: Validation Failed", criteria.DebugMode)
		End If
		WriteToDebugLog("Leaving _FTPDocuments", _debugMode)
		Return ftpErrors
	End Function

	''' <summary>
	''' Writes each document to &lt;Number&gt;.xml in the export folder and returns how many were
	''' written. It stops at the first recorded error, including one already present when it is
	''' called, so the count covers only the files written before the failure. Documents that share
	''' a Number write the same file, and the later one replaces the earlier.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Function _GenerateDocumentXMLFiles(iDocExportCriteria As iDocExportCriteria, documentsToExport As List(Of Document), exportResult As iDocExportResults) As Integer
		WriteToDebugLog("Entering _GenerateDocumentXMLFiles", _debugMode)
		Dim filesCreated As Integer = 0

        For Each item In documentsToExport
            Dim fileName As String = String.Format("{0}.xml", item.Number)
            Dim filePath As String = Path.Combine(iDocExportCriteria.BaseExportFolder, fileName)

            If Not exportResult.Errors.Any Then
                Dim isCreated As Boolean = _HandleDocumentCreation(item, exportResult, filePath)

                If isCreated Then
                    filesCreated = filesCreated + 1
                End If
            Else
                Exit For
            End If
        Next
		WriteToDebugLog("Leaving _GenerateDocumentXMLFiles", _debugMode)
		Return filesCreated
	End Function

	''' <summary>
	''' Returns the directory of the executing assembly, found by turning its CodeBase URI into a
	''' local path. It returns an empty string when that path is not an existing file, and
	''' _WriteToLog and _StartNewCurrentFileLog then skip writing.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Function _GetLocalPath() As String
		Dim result As String = String.Empty
		Dim codeBase As String = Reflection.Assembly.GetExecutingAssembly().CodeBase
		Dim directoryPath As String = New Uri(codeBase).LocalPath

		If File.Exists(directoryPath) Then
			Dim info As New FileInfo(directoryPath)

			result = info.DirectoryName
		End If
		Return result
	End Function

	''' <summary>
	''' Serializes one document with ToXml and writes it with File.CreateText, which replaces any
	''' existing file. Returns true only when the write completed. Each listed file-system exception
	''' becomes an error message and returns false; any other exception, including one from ToXml,
	''' propagates to the caller.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Function _HandleDocumentCreation(document As Document, exportResult As iDocExportResults, filePath As String) As Boolean
		WriteToDebugLog("Entering _HandleDocumentCreation", _debugMode)
		Dim docWasCreated As Boolean

		Try
			Using writer As StreamWriter = File.CreateText(filePath)
				writer.Write(document.ToXml)
				docWasCreated = True
			End Using
		Catch ex As NotSupportedException
			Dim message As String = String.Format("Unable to Export File {0}: The export path cannot be found (IE it is on a mapped drive that is not accessible).", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		Catch ex As DirectoryNotFoundException
			Dim message As String = String.Format("Unable to Export File {0}: The export path cannot be found (IE it is on a mapped drive that is not accessible).", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		Catch ex As PathTooLongException
			Dim message As String = String.Format("Unable to Export File {0}: The export path exceeds the allowed limit of 260 characters.", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		Catch ex As UnauthorizedAccessException
			Dim message As String = String.Format("Unable to Export File {0}: User does not have required permission to create files in the directory specified in the 'File Path' property.", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		Catch ex As ArgumentNullException
			Dim message As String = String.Format("Unable to Export File {0}: There is an empty path.", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		Catch ex As ArgumentException
			Dim message As String = String.Format("Unable to Export File {0}: There is an empty path or the path contains one or more invalid characters as specified in InvalidPathsChars.", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		Catch ex As IOException
			Dim message As String = String.Format("Unable to Export File {0}. IO Exception Occured", filePath)
			WriteToDebugLog(String.Format("Error: {0}", message), _debugMode)
			exportResult.Errors.Add(message)
		End Try
        WriteToDebugLog("Leaving _HandleDocumentCreation", _debugMode)
		Return docWasCreated
	End Function

	''' <summary>
	''' Registers the event source at construction so that later WriteEventLog calls usually find it
	''' already present. Failures, commonly a lack of permission to create a source, are swallowed.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.TRIVIAL)>
    Private Sub _InitializeEventLog()
        WriteToDebugLog("Entering _InitializeEventLog", _debugMode)

		Try
            If Not EventLog.SourceExists("iDoc Export Plugin") Then
                EventLog.CreateEventSource("iDoc Export Plugin", "Application")
            End If
        Catch ex As Exception
			WriteToDebugLog(String.Format("Error: {0}", ex.ToString), _debugMode)
		End Try

        WriteToDebugLog("Leaving _InitializeEventLog", _debugMode)
	End Sub

	''' <summary>
	''' Creates BaseExportFolder if it is missing; otherwise deletes the files directly inside it.
	''' Subfolders and their files are left in place and are later zipped with everything else. Each
	''' listed failure is mapped to a message about the File Path setting and recorded rather than
	''' thrown.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _InitializeExportDirectory(criteria As iDocExportCriteria, exportResult As iDocExportResults)
		WriteToDebugLog("Entering _InitializeExportDirectory", _debugMode)

		Try
            If Not Directory.Exists(criteria.BaseExportFolder) Then
                Directory.CreateDirectory(criteria.BaseExportFolder)
            Else
                Dim directory As New DirectoryInfo(criteria.BaseExportFolder)
                ' A file that cannot be deleted, such as one held open, raises IOException or
                ' UnauthorizedAccessException, which stops the clearing and leaves the remaining
                ' files.
                For Each result In directory.EnumerateFiles
                    result.Delete()
                Next
            End If
        Catch ex As NotSupportedException
            Dim message As String = String.Format("{0}: Unable to export: The value specified in the 'File Path' property is invalid because it contains a colon ("":"") that is not part of the drive label (""C:\"").", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        Catch ex As DirectoryNotFoundException
            Dim message As String = String.Format("{0}: Unable to export: The specified value in the 'File Path' property is invalid (for example, it resides on a mapped drive that is not accessible).", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        Catch ex As PathTooLongException
            Dim message As String = String.Format("{0}: Unable to export: The value specified in the 'File Path' property exceeds the allowed 248 characters.", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        Catch ex As IOException
            Dim message As String = String.Format("{0}: Unable to export: Invalid directory specified in the 'File Path' property or the network name is not known.", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        Catch ex As UnauthorizedAccessException
            Dim message As String = String.Format("{0}: Unable to export: The directory specified in the 'File Path' property does not exist and the current user does not have the appropriate permissions to create it.", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        Catch ex As ArgumentNullException
            Dim message As String = String.Format("{0}: Unable to export: The 'File Path' property is not set.", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        Catch ex As ArgumentException
            Dim message As String = String.Format("{0}: Unable to export: Invalid directory specified in the 'File Path' property.", CurrentDateTime.ToString())
            WriteToDebugLog(String.Format("Error: {0}", message), criteria.DebugMode)
            exportResult.Errors.Add(message)
        End Try
		WriteToDebugLog("Leaving _InitializeExportDirectory", _debugMode)
	End Sub

	''' <summary>
	''' Writes a blank line, the completion line with ExportedDocumentCount and a row of asterisks
	''' to both logs; the asterisk row separates one run from the next in the cumulative log.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _PerformFinalExportLogging(ByRef results As iDocExportResults)
		WriteToDebugLog("Entering _PerformFinalExportLogging", _debugMode)

		Try
            Dim logMessage As String = String.Format("{0}: Export completed - exported {1} documents.", CurrentDateTime.ToString("M/d/yyyy h:mm:ss tt"), results.ExportedDocumentCount)

            _WriteToFullLog(String.Empty, results)
            _WriteToFullLog(logMessage, results)
            _WriteToFullLog("********************************************************************************************************************", results)
            _WriteToCurrentExportLog(String.Empty, results)
            _WriteToCurrentExportLog(logMessage, results)
            _WriteToCurrentExportLog("********************************************************************************************************************", results)
        Catch exception As Exception
			WriteToDebugLog(String.Format("Error: {0}", exception.ToString), _debugMode)
		End Try

		WriteToDebugLog("Leaving _PerformFinalExportLogging", _debugMode)
		End Sub

	''' <summary>
	''' Builds a stats element whose ExportDateTime attribute is the new sync time and, when the
	''' iDoc_dates option is set, adds that option's XML as a child. The option must parse as a
	''' single element, because XElement.Parse needs exactly one root. Only the Save is guarded, so
	''' a failure reading or parsing the option is not turned into a result error.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _WriteStats(syncDateTime As DateTime, baseExportPath As String, exportResults As iDocExportResults)
		WriteToDebugLog("Entering _WriteStats", _debugMode)
		Dim iDoc_dates As String = _optionsDal.Value.GetOptionValue(New OptionCriteria() With {.OptionKey = "iDoc_dates"})
        Dim stats As XElement = <stats ExportDateTime=<%= syncDateTime.ToString("M/d/yyyy h:mm:ss tt") %>></stats>

        If Not String.IsNullOrWhiteSpace(iDoc_dates) Then
            stats.Add(XElement.Parse(iDoc_dates))
        End If

		Dim filePath As String = Path.Combine(baseExportPath, stats_file_name)

        Try
            stats.Save(filePath)
        Catch exception As Exception
			WriteToDebugLog(String.Format("Error: {0}", exception.ToString), _debugMode)
            exportResults.Errors.Add("Unable to write 'stats.xml' file - An exception occurred.")
        End Try
		WriteToDebugLog("Leaving _WriteStats", _debugMode)
	End Sub

	''' <summary>
	''' Opening the StreamWriter with append set to False truncates the file to zero length, and
	''' nothing is written. This is skipped when the assembly folder cannot be resolved.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
	Private Sub _StartNewCurrentFileLog()
		WriteToDebugLog("Entering _StartNewCurrentFileLog", _debugMode)
		If String.IsNullOrWhiteSpace(_currentLogFileName) Then
            _SetCurrentExportLogFileName()
        End If

        Dim localPath As String = _GetLocalPath()

        If Not String.IsNullOrWhiteSpace(localPath) AndAlso Directory.Exists(localPath) Then
            Dim filePath As String = Path.Combine(localPath, _currentLogFileName)

            Using writer As New StreamWriter(filePath, False)
                writer.Flush()
				writer.Close()
			End Using
		End If
		WriteToDebugLog("Leaving _StartNewCurrentFileLog", _debugMode)
	End Sub

	''' <summary>
	''' Checks the host, user name and password for blank values and the port for 0, adding one
	''' message per missing setting so that all problems are reported together.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MISCELLANEOUS)>
    Private Function _ValidateFTPSettings(iDocExportCriteria As iDocExportCriteria) As List(Of String)
		WriteToDebugLog("Entering _ValidateFTPSettings", _debugMode)
		Dim errors As New List(Of String)

		If String.IsNullOrWhiteSpace(iDocExportCriteria.FTPHost) Then
			errors.Add(String.Format("{0}: Unable to transmit files: FTP Host is not set.", CurrentDateTime.ToString))
		End If

		If String.IsNullOrWhiteSpace(iDocExportCriteria.FTPUsername) Then
			errors.Add(String.Format("{0}: Unable to transmit files: FTP username is not set.", CurrentDateTime.ToString))
		End If

		If String.IsNullOrWhiteSpace(iDocExportCriteria.FTPPassword) Then
			errors.Add(String.Format("{0}: Unable to transmit files: FTP password is not set.", CurrentDateTime.ToString))
		End If

		If iDocExportCriteria.FTPPort = 0 Then
			errors.Add(String.Format("{0}: Unable to transmit files: FTP Port is not set.", CurrentDateTime.ToString))
		End If
		WriteToDebugLog("Leaving _ValidateFTPSettings", _debugMode)
		Return errors
	End Function

	''' <summary>
	''' Writes a dashed block that lists every error in results to both logs, each error followed by
	''' a blank line. The header and footer writes pass results, so their failures are added to
	''' Errors. The per-error writes do not pass it, so the list is not changed while it is being
	''' enumerated.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _WriteErrorsToLogs(ByRef results As iDocExportResults)
		WriteToDebugLog("Entering _WriteErrorsToLogs", _debugMode)

        _WriteToFullLog(String.Empty, results)
        _WriteToCurrentExportLog(String.Empty, results)

        _WriteToFullLog("----------------------------------------------------------------------------------------------------", results)
        _WriteToCurrentExportLog("----------------------------------------------------------------------------------------------------", results)
        _WriteToFullLog("Errors:", results)
        _WriteToCurrentExportLog("Errors:", results)

        For Each errorMessage In results.Errors
            _WriteToFullLog(errorMessage)
            _WriteToCurrentExportLog(errorMessage)

            _WriteToFullLog(String.Empty)
            _WriteToCurrentExportLog(String.Empty)
        Next

        _WriteToFullLog("----------------------------------------------------------------------------------------------------", results)
        _WriteToCurrentExportLog("----------------------------------------------------------------------------------------------------", results)
		WriteToDebugLog("Leaving _WriteErrorsToLogs", _debugMode)
	End Sub

	''' <summary>
	''' Reads the township and range digit limits and the TRS prefix and suffix flags from options
	''' and passes them to the DAL query. Digit options that are not numeric become 0, so "3" gives
	''' 3 and a blank value gives 0. The DAL call sits outside the Try, so only failures writing
	''' gov_lots.xml are recorded.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _WriteGovernmentLots(baseExportFolder As String, exportResult As iDocExportResults)
		WriteToDebugLog("Entering _WriteGovernmentLots", _debugMode)
		Dim utilitiesProcessor As New UtilitiesProcessor(_connectionString)
		Dim filePath As String = Path.Combine(baseExportFolder, government_lots_file_name)

		Dim optionMaxTownshipDigits As String = _optionsDal.Value.GetOptionValue(New OptionCriteria With {.OptionKey = "max_twp_digits"})
		Dim optionUseTRSPrefix As Boolean = utilitiesProcessor.GetBooleanOption(New OptionCriteria With {.OptionKey = "use_trs_prefix"})
		Dim optionUseTRSSuffix As Boolean = utilitiesProcessor.GetBooleanOption(New OptionCriteria With {.OptionKey = "use_trs_suffix"})
		Dim optionMaxRangeDigits As String = _optionsDal.Value.GetOptionValue(New OptionCriteria With {.OptionKey = "max_rge_digits"})

		Dim intTownshipDigits As Integer = If(IsNumeric(optionMaxTownshipDigits), CInt(optionMaxTownshipDigits), 0)
		Dim intRangeDigits As Integer = If(IsNumeric(optionMaxRangeDigits), CInt(optionMaxRangeDigits), 0)

		Dim governmentLotResults As GovernmentLots = _iDocSyncDal.Value.GetGovernmentLotsForExport(intTownshipDigits, optionUseTRSPrefix, optionUseTRSSuffix, intRangeDigits)

		Try
            Using writer As StreamWriter = File.CreateText(filePath)
                writer.Write(governmentLotResults.ToXml)
            End Using
        Catch exception As NotSupportedException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: The export path cannot be found (IE it is on a mapped drive that is not accessible). {0}", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch exception As DirectoryNotFoundException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: The export path cannot be found (IE it is on a mapped drive that is not accessible). {0}", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch exception As PathTooLongException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: The export path exceeds the allowed limit of 260 characters. {0}", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch exception As UnauthorizedAccessException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: User does not have required permission to create files in the directory specified in the 'File Path' property. {0}", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch exception As ArgumentNullException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: There is an empty path. {0}", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch exception As ArgumentException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: There is an empty path or the path contains one or more invalid characters as specified in InvalidPathsChars. {0}", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch exception As IOException
            Dim message As String = String.Format("Unable to Export 'gov_lots.xml' file: The following IO exception occurred:{0}.", exception.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        End Try
		WriteToDebugLog("Leaving _WriteGovernmentLots", _debugMode)
	End Sub

	''' <summary>
	''' Writes the DAL's instrument list as instruments.xml, replacing any existing file. Only the
	''' listed file-system exceptions from the write are recorded; a failing DAL call propagates.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _WriteInstruments(baseExportFolder As String, exportResult As iDocExportResults)
		WriteToDebugLog("Entering _WriteInstruments", _debugMode)
		Dim filePath As String = Path.Combine(baseExportFolder, instruments_file_name)
        Dim instruments As iDocExportInstruments = _iDocSyncDal.Value.GetInstrumentsForiDocExport()

        Try
            Using writer As StreamWriter = File.CreateText(filePath)
                writer.Write(instruments.ToXml)
            End Using
        Catch ex As NotSupportedException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: The export path cannot be found (IE it is on a mapped drive that is not accessible). {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As DirectoryNotFoundException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: The export path cannot be found (IE it is on a mapped drive that is not accessible). {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As PathTooLongException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: The export path exceeds the allowed limit of 260 characters. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As UnauthorizedAccessException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: User does not have required permission to create files in the directory specified in the 'File Path' property. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As ArgumentNullException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: There is an empty path. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As ArgumentException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: There is an empty path or the path contains one or more invalid characters as specified in InvalidPathsChars. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As IOException
            Dim message As String = String.Format("Unable to Export 'instruments.xml' file: The following IO exception occurred. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        End Try
		WriteToDebugLog("Leaving _WriteInstruments", _debugMode)		
	End Sub

	''' <summary>
	''' Asks the DAL for removals since lastSyncDateTime, which DoExport takes from the criteria as
	''' the previous sync time, and writes them as removals.xml. The listed file-system failures
	''' become result errors.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _WriteRemovals(baseExportFolder As String, lastSyncDateTime As DateTime?, exportResult As iDocExportResults)
		WriteToDebugLog("Entering _WriteRemovals", _debugMode)
		Dim filePath As String = Path.Combine(baseExportFolder, removals_file_name)
        Dim removals As iDocExportRemovals = _iDocSyncDal.Value.GetRemovalsForiDocExport(lastSyncDateTime)

        Try
            Using writer As StreamWriter = File.CreateText(filePath)
                writer.Write(removals.ToXml)
            End Using
        Catch ex As NotSupportedException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: The export path cannot be found (IE it is on a mapped drive that is not accessible). {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As DirectoryNotFoundException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: The export path cannot be found (IE it is on a mapped drive that is not accessible). {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As PathTooLongException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: The export path exceeds the allowed limit of 260 characters. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As UnauthorizedAccessException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: User does not have required permission to create files in the directory specified in the 'File Path' property. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As ArgumentNullException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: There is an empty path. {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As ArgumentException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: There is an empty path or the path contains one or more invalid characters as specified in InvalidPathsChars.{0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        Catch ex As IOException
            Dim message As String = String.Format("Unable to Export 'rermovals.xml' file: The following IO exception occurred: {0}", ex.ToString)
            WriteToDebugLog(message, _debugMode)
            exportResult.Errors.Add(message)
        End Try
		WriteToDebugLog("Leaving _WriteRemovals", _debugMode)
	End Sub

	''' <summary>
	''' Appends to the current export log and resolves its file name on first use. results is ByRef
	''' and optional: when it is given, a write failure is added to its Errors; when it is omitted,
	''' the failure reaches only the debug log.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
	Private Sub _WriteToCurrentExportLog(logMessage As String, Optional ByRef results As iDocExportResults = Nothing)
		WriteToDebugLog("Entering _WriteToCurrentExportLog", _debugMode)
		If String.IsNullOrWhiteSpace(_currentLogFileName) Then
			_SetCurrentExportLogFileName()
		End If

		_WriteToLog(logMessage, _currentLogFileName, results)
		WriteToDebugLog("Leaving _WriteToCurrentExportLog", _debugMode)
	End Sub
	
	''' <summary>
	''' Appends to SyncLog.txt, which nothing in this class truncates, so it keeps every run's
	''' messages. Failures are handled the same way as for the current export log.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DATA_FUNCTION)>
    Private Sub _WriteToFullLog(logMessage As String, Optional ByRef results As iDocExportResults = Nothing)
		WriteToDebugLog("Entering _WriteToFullLog", _debugMode)
		_WriteToLog(logMessage, log_file_name, results)
		WriteToDebugLog("Leaving _WriteToFullLog", _debugMode)
	End Sub

	''' <summary>
	''' Appends one line to the named file in the assembly folder, creating the file if needed, and
	''' does nothing when that folder cannot be resolved. An empty message writes a blank line,
	''' which callers use as a separator.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.WEB_FUNCTION)>
    Private Sub _WriteToLog(message As String, filename As String, ByRef results As iDocExportResults)
		WriteToDebugLog("Entering _WriteToLog", _debugMode)
		Dim localPath As String = _GetLocalPath()
		
		If Not String.IsNullOrWhiteSpace(localPath) AndAlso Directory.Exists(localPath) Then
			Dim filePath As String = Path.Combine(localPath, filename)
			Dim writer As StreamWriter

			Try
				writer = New StreamWriter(filePath, True)

				Using writer
					writer.WriteLine(message)
					writer.Close()
				End Using

			Catch exception As Exception
				WriteToDebugLog(String.Format("Error: {0}", exception.ToString), _debugMode)

				' writer is Nothing when the StreamWriter constructor itself threw, so the check
				' avoids calling Close on Nothing.
				If writer IsNot Nothing Then
					writer.Close()
					writer.Dispose()
				End If

				' Only exception.Message goes into results; the full exception text goes to the
				' debug log above.
				If Not results Is Nothing Then
					results.Errors.Add(exception.Message)
				End If
			End Try
		End If
        WriteToDebugLog("Leaving _WriteToLog", _debugMode)
	End Sub

#End Region
End Class
