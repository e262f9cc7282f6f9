' Builds and reads a database-backed queue of document and image sync records.
' PopulateRecordSyncQueue collects new and changed document ids, loads those documents in batches
' into the shared _documentsToExport list, and queues add-or-update rows for each document and its
' recently modified images, plus remove rows for deletions. GetRecordSyncQueueProcessArgs later
' reads every queued row, collapses the rows to one entry per document/image pair, and turns each
' entry into argument objects. Those objects carry the document, the image file as Base64, or a
' bare removal marker. Calling populate first on the same instance lets the second method reuse
' the loaded documents instead of fetching each one again.
Imports DocuProCommon.Criteria
Imports DocuProCommon.DB
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Entities.Abstract
Imports DocuProCommon.POCO.iDocCounty
Imports DocuProCommon.Arguments
Imports DocuProCommon.Args.Region
Imports DocuProCommon.Args
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Core.Configuration
Imports DocuProSecUtil
Imports DocuProCommon.Core.Utilities
Imports MoreLinq
''' <summary>
''' Holds no queue rows itself; every queue read and write goes through the lazily created data
''' access objects below.
''' </summary>
Public Class RecordSyncQueueProcessor

#Region "Properties"

    ''' <summary>
    ''' Null, empty or whitespace means every data access object is built with its parameterless
    ''' constructor instead of this string.
    ''' </summary>
    Private ReadOnly _connectionString As String

    ''' <summary>
    ''' Each Lazy runs its factory on the first .Value access, so constructing the processor opens
    ''' nothing and unused data access objects are never created.
    ''' </summary>
    Private _recordSyncQueueDal As Lazy(Of SoldaZa.DAL.RecordSyncQueueDal)
    Private _documentDal As Lazy(Of SoldaZa.DAL.DocumentDal)
    Private _imageDal As Lazy(Of SoldaZa.DAL.ImageDal)
    Private _instrumentDal As Lazy(Of SoldaZa.DAL.InstrumentDal)
    Private _departmentDal As Lazy(Of SoldaZa.DAL.DepartmentDal)
    Private _iDocExportDal As Lazy(Of SoldaZa.DAL.iDocExportDal)
    Private _optionsDal As Lazy(Of SoldaZa.DAL.OptionsDal)

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileAccess)>
    Public ReadOnly Property CurrentDateTime As DateTime
        Get
            ' Each read sends a fresh request to TIME_SERVER, and any exception falls back to the
            ' local clock, so callers may get either time source.
            Try
                Dim timeClient As New NTPClient.NTPClient(TIME_SERVER)
                timeClient.Connect(False)
                Return timeClient.TransmitTimestamp
            Catch ex As Exception
                Return Now
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read from application settings when the instance is created, because field initializers run
    ''' before the constructor body.
    ''' </summary>
    Private ReadOnly TIME_SERVER As String = My.Settings.TimeServer

    ''' <summary>
    ''' Filled by PopulateRecordSyncQueue and searched by GetRecordSyncQueueProcessArgs; it lives as
    ''' long as the instance, which is how the second method can skip database reads.
    ''' </summary>
    Private _documentsToExport As New List(Of DocuProCommon.iDocSync.Document)

#End Region

#Region "Constructor"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Public Sub New()
        ' Leaves _connectionString as Nothing, so each loader takes its parameterless branch.
        _InitializeDals()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Sub _InitializeDals()
        ' Only the factories are stored here; the connection string is read when each Lazy is
        ' first used, not now.
        _recordSyncQueueDal = New Lazy(Of SoldaZa.DAL.RecordSyncQueueDal)(Function() _LoadRecordSyncQueueDal())
        _documentDal = New Lazy(Of SoldaZa.DAL.DocumentDal)(Function() _LoadDocumentDal())
        _imageDal = New Lazy(Of SoldaZa.DAL.ImageDal)(Function() _LoadImageDal())
        _instrumentDal = New Lazy(Of SoldaZa.DAL.InstrumentDal)(Function() _LoadInstrumentDal())
        _departmentDal = New Lazy(Of SoldaZa.DAL.DepartmentDal)(Function() _LoadDepartmentDal())
        _iDocExportDal = New Lazy(Of SoldaZa.DAL.iDocExportDal)(Function() _LoadiDocExportDal())
        _optionsDal = New Lazy(Of SoldaZa.DAL.OptionsDal)(Function() _LoadOptionsDal())
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadRecordSyncQueueDal() As SoldaZa.DAL.RecordSyncQueueDal
        ' Whitespace counts as no connection string, so "   " behaves the same as Nothing.
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.RecordSyncQueueDal()
        Return New SoldaZa.DAL.RecordSyncQueueDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadDocumentDal() As SoldaZa.DAL.DocumentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.DocumentDal()
        Return New SoldaZa.DAL.DocumentDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadImageDal() As SoldaZa.DAL.ImageDal
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.ImageDal()
        Return New SoldaZa.DAL.ImageDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadInstrumentDal() As SoldaZa.DAL.InstrumentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.InstrumentDal()
        Return New SoldaZa.DAL.InstrumentDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadDepartmentDal() As SoldaZa.DAL.DepartmentDal
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.DepartmentDal()
        Return New SoldaZa.DAL.DepartmentDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadiDocExportDal() As SoldaZa.DAL.iDocExportDal
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.iDocExportDal()
        Return New SoldaZa.DAL.iDocExportDal(_connectionString)
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALoadFromConfig)>
    Private Function _LoadOptionsDal() As SoldaZa.DAL.OptionsDal
        If String.IsNullOrWhiteSpace(_connectionString) Then Return New SoldaZa.DAL.OptionsDal()
        Return New SoldaZa.DAL.OptionsDal(_connectionString)
    End Function

#End Region

#Region "Private Methods"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileAccess)>
    Private Function _GetImageAsBase64(imageEntity As ImageEntity, resourcePath As String) As String
        ' For resource path C:\res, RelativePath 2020\01 and Filename a.tif this gives
        ' C:\res\Images\2020\01\a.tif; a rooted RelativePath would make Path.Combine drop the
        ' earlier parts.
        Dim imagePath = IO.Path.Combine(resourcePath, "Images", imageEntity.RelativePath, imageEntity.Filename)
        If IO.File.Exists(imagePath) Then
            Return Convert.ToBase64String(IO.File.ReadAllBytes(imagePath))
        Else
            ' A missing file yields an empty string rather than an exception, so one absent image
            ' does not stop the caller.
            Return String.Empty
        End If
    End Function

#End Region

#Region "Public Methods"
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.GenericWrapper)>
    Public Sub AddQueueRecord(args As AddSyncQueueRecordArgs)
        _recordSyncQueueDal.Value.AddQueueItem(args.QueueRecord)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.GenericWrapper)>
    Public Sub DeleteQueueRecord(queueRecord As RecordSyncQueueEntity)
        _recordSyncQueueDal.Value.DeleteQueueItem(queueRecord)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.GenericWrapper)>
    Public Sub RemoveRecords(queueRecordIds As List(Of Integer))
        _recordSyncQueueDal.Value.RemoveDocumentSyncQueueRecords(queueRecordIds)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.GenericWrapper)>
    Public Sub MarkItemAsChecked(recordSyncQueueEntity As RecordSyncQueueEntity, queueRecordIds As List(Of Integer), message As String)
        ' Passes the entity, the related queue ids and the message through unchanged; which rows
        ' get marked is decided by the data access object.
        _recordSyncQueueDal.Value.MarkDocumentSyncQueueItemAsChecked(recordSyncQueueEntity, queueRecordIds, message)
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileAccess)>
    Public Sub WriteEventLog(message As String, entryType As EventLogEntryType, isLoggingEnabled As Boolean)
        Try
            ' When logging is off nothing is written, and the event source is not created.
            If isLoggingEnabled Then
                ' The source is registered under the Application log on first use; creating a
                ' source can need elevated rights, and any failure here is swallowed by the empty
                ' Catch, so logging never interrupts sync work.
                If Not EventLog.SourceExists("iDoc Sync Plugin") Then EventLog.CreateEventSource("iDoc Sync Plugin", "Application")
                EventLog.WriteEntry("iDoc Sync Plugin", message, entryType)
            End If
        Catch ex As Exception

        End Try

    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.FileAccess)>
    Public Sub PopulateRecordSyncQueue(iDocExportCriteria As DocuProCommon.Criteria.iDocExportCriteria)

        Dim results As New DocuProCommon.iDocSync.iDocExportResults()

        ' Passed unchanged as the base path to GetDocumentsForiDocSync, so documents are fetched
        ' with an empty base path.
        Dim basePath As String = String.Empty
        Dim newAndChangedDocumentIds As New List(Of Integer)
        Dim recordsToAdd As List(Of RecordSyncQueueEntity) = New List(Of RecordSyncQueueEntity)

        newAndChangedDocumentIds = _iDocExportDal.Value.GetNewAndChangedDocumentIdsForiDocExport(iDocExportCriteria)

        ' A Nothing or empty id list skips document and image queuing entirely, but removals below
        ' are still checked.
        If newAndChangedDocumentIds IsNot Nothing AndAlso newAndChangedDocumentIds.Any() Then

            Dim docIds As New List(Of Integer)
            Dim numTotalDocsFound = newAndChangedDocumentIds.Count

            Dim numDocsIteratedOver As Integer = 0
            docIds.AddRange(newAndChangedDocumentIds)
            WriteEventLog("Iterating Documents...", EventLogEntryType.Information, iDocExportCriteria.EnableLogging)
            ' The counter, not the list length, ends the loop: 2,500 ids give batches of 1000,
            ' 1000 and 500, after which the counter equals the total.
            Do While numDocsIteratedOver < numTotalDocsFound
                Try
                    ' Take plus RemoveRange keeps the next unread ids at the front of docIds for
                    ' the following pass.
                    Dim docBatchIds = docIds.Take(1000).ToList()
                    ' Increment the number of docs iterated over against the total number fo docs found
                    numDocsIteratedOver += docBatchIds.Count
                    ' Remove the record ids from the master list that were acquired in the previous step
                    docIds.RemoveRange(0, docBatchIds.Count)

                    ' Get the batch of new and changed documents
                    _documentsToExport.AddRange(_iDocExportDal.Value.GetDocumentsForiDocSync(docBatchIds, basePath))
                Catch ex As Exception
                    WriteEventLog(ex.ToString(), EventLogEntryType.Error, iDocExportCriteria.EnableLogging)
                    results.Errors.Add(String.Format("{0}: Unable to export: Encountered the following error retrieving document data.", CurrentDateTime.ToString()))
                    ' A failed batch stops all later batches, but documents from earlier batches
                    ' stay in _documentsToExport and are still queued below.
                    Exit Do
                End Try
            Loop
            WriteEventLog("Done iterating documents...", EventLogEntryType.Information, iDocExportCriteria.EnableLogging)

            WriteEventLog("Adding documents to queue...", EventLogEntryType.Information, iDocExportCriteria.EnableLogging)
            ' One Try wraps the whole loop, so an exception part-way stops further rows, yet rows
            ' already in recordsToAdd are still written at the end of the method.
            Try

                ' Add all the records to the sync queue


                For Each document In _documentsToExport

                    ' add document to the sync queue
                    Dim documentQueueRecord = New RecordSyncQueueEntity() With {
                            .DocumentNumber = document.Number,
                            .DocumentID = document.DocumentId,
                            .DepartmentName = document.Department,
                            .TypeID = SyncItemTypes.Document,
                           .ActionID = SyncActions.AddOrUpdate,
                           .ProcessID = SyncProcesses.iDocSync, .ResponseMessage = String.Empty}
                    ' Every loaded document gets a queue row, whatever its dates; only images are
                    ' filtered by date.
                    recordsToAdd.Add(documentQueueRecord)


                    ' Add all the images for each document to the sync queue
                    For Each image In document.Images
                        ' An image is queued when either date is missing or it changed at or after
                        ' the last sync: with last sync at 10:00, an image modified at 09:59 is
                        ' skipped and one modified at 10:00 is queued.
                        If Not image.LastModified.HasValue OrElse Not iDocExportCriteria.LastSyncDateTime.HasValue OrElse image.LastModified >= iDocExportCriteria.LastSyncDateTime.Value Then
                            Dim imageQueueRecord = New RecordSyncQueueEntity() With {
                                .DocumentNumber = document.Number,
                                .DocumentID = document.DocumentId,
                                .ImageID = image.ImageId,
                                .DepartmentName = document.Department,
                                .TypeID = SyncItemTypes.Image,
                                .ActionID = SyncActions.AddOrUpdate,
                                .ProcessID = SyncProcesses.iDocSync, .ResponseMessage = String.Empty}
                            recordsToAdd.Add(imageQueueRecord)
                        End If
                    Next
                Next
            Catch ex As Exception
                WriteEventLog($"Error populating documents to sync queue: {ex.Message}", Diagnostics.EventLogEntryType.Error, iDocExportCriteria.EnableLogging)
            End Try
            WriteEventLog("Done adding documents to queue...", EventLogEntryType.Information, iDocExportCriteria.EnableLogging)
        End If

        ' Runs whether or not any documents were found, and passes LastSyncDateTime as given,
        ' including Nothing.
        Dim removals = _recordSyncQueueDal.Value.GetRemovalsForiDocSync(iDocExportCriteria.LastSyncDateTime)
        If removals IsNot Nothing AndAlso removals.Any() Then
            Try
                WriteEventLog("Adding removals to queue...", EventLogEntryType.Information, iDocExportCriteria.EnableLogging)
                For Each removal In removals
                    ' add document to the sync queue
                    Dim documentQueueRecord = New RecordSyncQueueEntity() With {
                        .DocumentNumber = removal.Number,
                        .DocumentID = removal.DocumentId,
                        .TypeID = SyncItemTypes.Document,
                       .ActionID = SyncActions.Remove,
                       .ProcessID = SyncProcesses.iDocSync, .ResponseMessage = String.Empty}
                    ' Removal rows are inserted one by one right away, so they reach the queue
                    ' before the batched add-or-update rows; they carry no department name or
                    ' image id.
                    _recordSyncQueueDal.Value.AddQueueItem(documentQueueRecord)
                Next
                WriteEventLog("Done adding removals to queue...", EventLogEntryType.Information, iDocExportCriteria.EnableLogging)
            Catch ex As Exception
                WriteEventLog($"Error populating removals to sync queue: {ex.Message}", Diagnostics.EventLogEntryType.Error, iDocExportCriteria.EnableLogging)
            End Try
        End If

        ' Runs even when recordsToAdd is empty; unlike the steps above, an exception here is not
        ' caught and reaches the caller.
        _recordSyncQueueDal.Value.AddQueueItems(recordsToAdd)

    End Sub

    ''' <summary>
    ''' Returns one argument object per distinct document/image pair in the queue, each with the
    ''' chosen queue row and the ids of all rows it covers.
    ''' </summary>
    Public Function GetRecordSyncQueueProcessArgs(countyKey As String, enableLogging As Boolean) As List(Of RecordSyncQueueProcessArgs)
        WriteEventLog("Beginning to get items from sync queue...", EventLogEntryType.Information, enableLogging)
        Dim recordSyncQueueProcessArgsList As New List(Of RecordSyncQueueProcessArgs)


        ' The stored resource_path option is the root folder under which image files are looked
        ' up.
        Dim resourcePath = _optionsDal.Value.GetOptionValue(New OptionCriteria() With {.OptionKey = "resource_path"})

        ' Get items from processing queue
        Dim allSyncQueueItems = _recordSyncQueueDal.Value.GetListOfSyncDocumentQueueItems()
        ' MoreLinq DistinctBy keeps the first row per pair; Key makes the anonymous type compare
        ' by value, so rows (5, Nothing), (5, Nothing) and (5, 12) give two entries: document 5
        ' and image 12 of document 5.
        Dim firstSyncItemByDocImage = allSyncQueueItems.DistinctBy(Function(x) New With {Key x.DocumentID, Key x.ImageID})


        For Each syncItem In firstSyncItemByDocImage
            Dim recordSyncQueueProcessArgs = New RecordSyncQueueProcessArgs()


            ' We iterate over each sync item and create an arg entity
            ' We get the latest add or update record for each document
            Dim syncItemsForCurrentDoc As List(Of RecordSyncQueueEntity)
            ' Create a new sync queue record so that we never have a null sync queue id
            Dim currentSyncItem As RecordSyncQueueEntity = New RecordSyncQueueEntity()
            ' Image entries match rows with the same document and image id; document entries match
            ' only rows of that document with no image id. Both lists are newest first.
            If syncItem.ImageID IsNot Nothing Then
                syncItemsForCurrentDoc = allSyncQueueItems.Where(Function(x) x.DocumentID = syncItem.DocumentID AndAlso x.ImageID IsNot Nothing AndAlso x.ImageID.Value = syncItem.ImageID.Value).OrderByDescending(Function(x) x.DateTimeStamp).ToList()
            Else
                syncItemsForCurrentDoc = allSyncQueueItems.Where(Function(x) x.DocumentID = syncItem.DocumentID AndAlso x.ImageID Is Nothing).OrderByDescending(Function(x) x.DateTimeStamp).ToList()
            End If

            ' Overwrite currentSyncItem with removal (if applicable)
            If syncItemsForCurrentDoc.Any(Function(x) x.ActionID = SyncActions.Remove OrElse x.ActionID = SyncActions.Add) Then
                ' Any Remove or Add row beats newer AddOrUpdate rows: for rows AddOrUpdate at
                ' 11:00 and Remove at 10:00, the 10:00 Remove is chosen.
                currentSyncItem = syncItemsForCurrentDoc.Select(Function(record) record) _
                    .Where(Function(record) record.ActionID = SyncActions.Remove OrElse record.ActionID = SyncActions.Add) _
                    .FirstOrDefault()
            ElseIf syncItemsForCurrentDoc.Any()
                ' Without Remove or Add rows, the newest row is used; the list always holds at
                ' least syncItem itself, so this branch is taken.
                currentSyncItem = syncItemsForCurrentDoc.FirstOrDefault()
            End If

            ' Ids of every row for the pair are kept, not just the chosen one, so the caller can
            ' clear or mark them all at once.
            recordSyncQueueProcessArgs.SyncQueueIdsForItem = syncItemsForCurrentDoc.Select(Function(record) record.RecordSyncID).ToList()

            ' The cached documents from PopulateRecordSyncQueue are checked first; only on a miss
            ' is the document fetched by id with an empty base path.
            Dim doc As DocuProCommon.iDocSync.Document = _documentsToExport.Where(Function(x) x.DocumentId = currentSyncItem.DocumentID).Select(Function(document) document).SingleOrDefault()

            If doc Is Nothing Then doc = _iDocExportDal.Value.GetDocumentsForiDocSync(New List(Of Integer)({currentSyncItem.DocumentID}), "").FirstOrDefault()

            ' If the document cannot be found for a non-removal, neither DocumentArgs nor
            ' ImageArgs is set and only the queue row is returned.
            If currentSyncItem.ActionID <> SyncActions.Remove AndAlso doc IsNot Nothing Then
                Select Case currentSyncItem.TypeID
                    Case SyncItemTypes.Document
                        ' Set the DocumentArgs
                        Dim documentArgs = New DocumentArgs() With {
                           .CountyKey = countyKey,
                           .Document = doc
                            }
                        recordSyncQueueProcessArgs.DocumentArgs = documentArgs
                    Case SyncItemTypes.Image
                        ' Image rows are expected to carry an ImageID here; .Value is read without
                        ' a check.
                        Dim imageEntity As ImageEntity = _imageDal.Value.GetImageEntity(currentSyncItem.ImageID.Value)

                        Dim imageAsBase64String As String = String.Empty
                        ' A missing image entity leaves the Base64 string empty, and the ImageArgs
                        ' still carries the Nothing entity.
                        If imageEntity IsNot Nothing Then imageAsBase64String = _GetImageAsBase64(imageEntity, resourcePath)

                        Dim imageArgs = New ImageArgs() With {
                           .Image = imageEntity,
                           .DocumentNumber = doc.Number,
                           .CountyKey = countyKey,
                           .DepartmentName = currentSyncItem.DepartmentName,
                            .ImageAsBase64String = imageAsBase64String
                            }
                        recordSyncQueueProcessArgs.ImageArgs = imageArgs
                End Select
            ElseIf currentSyncItem.ActionID = SyncActions.Remove Then
                Select Case currentSyncItem.TypeID
                    Case SyncItemTypes.Document
                        ' Set the DocumentArgs
                        Dim docSyncDoc As New DocuProCommon.iDocSync.Document() With {
                            .Number = currentSyncItem.DocumentNumber,
                            .DocumentId = currentSyncItem.DocumentID
                        }
                        Dim documentArgs = New DocumentArgs() With {
                            .Document = docSyncDoc,
                            .CountyKey = countyKey
                          }
                        recordSyncQueueProcessArgs.DocumentArgs = documentArgs
                    Case SyncItemTypes.Image
                        ' Set the ImageArgs
                        Dim imageArgs = New ImageArgs()
                        recordSyncQueueProcessArgs.ImageArgs = imageArgs
                End Select
            End If
            ' Always set, so every returned entry has a queue row even when neither kind of args
            ' was filled.
            recordSyncQueueProcessArgs.SyncQueueRecord = currentSyncItem

            recordSyncQueueProcessArgsList.Add(recordSyncQueueProcessArgs)

        Next
        WriteEventLog("Finished getting items from sync queue...", EventLogEntryType.Information, enableLogging)
        ' Sorted by timestamp, then document id, then document rows before image rows (False sorts
        ' before True), then image id; at equal timestamps, document 5 comes before image 12 of
        ' document 5.
        Return recordSyncQueueProcessArgsList.OrderBy(Function(x) x.SyncQueueRecord.DateTimeStamp).ThenBy(Function(x) x.SyncQueueRecord.DocumentID).ThenBy(Function(x) x.SyncQueueRecord.ImageID IsNot Nothing).ThenBy(Function(x) x.SyncQueueRecord.ImageID).ToList
    End Function


#End Region
End Class
