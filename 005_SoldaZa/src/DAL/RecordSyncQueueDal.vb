' Reads and writes the two record sync queue tables (document/image items and historical index
' items) and derives document removals from event log entries whose titles mention removal or
' deletion. The only state is the connection string fixed at construction; every public method
' opens its own DocuProDataContext from it, does its work and disposes it, so no tracked entities
' carry over between calls. The mark-as-checked methods clear a batch of queue rows down to one
' kept row and stamp that row. GetRemovalsForiDocSync turns each matching event log entry into a
' sync Document, using the private helper to pull a document number out of the entry's details
' text.
Imports System.Data.Entity
Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.Enums.ExcludeFromCodeCoverageReasons
Imports System.Linq.Expressions

Namespace DAL
Public Class RecordSyncQueueDal

  ''' <summary>
  ''' Set once by either constructor and read by every public method to build a short-lived context.
  ''' </summary>
  Private ReadOnly _connectionString As String

  <ExcludeFromCodeCoverage(General)>
  Public Sub New()
    ' The parameterless constructor takes the connection string from application settings.
    _connectionString = My.Settings.PrimaryConnectionString
  End Sub

  <ExcludeFromCodeCoverage(General)>
  Public Sub New(connectionString As String)
    _connectionString = connectionString
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageLackingIntegrationTesting)>
  Public Sub AddQueueItem(queueItem As RecordSyncQueueEntity)
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      entities.RecordSyncQueueEntities.Add(queueItem)
      entities.SaveChanges()
    End Using
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageLackingIntegrationTesting)>
  Public Sub AddQueueItems(queueItems As List(Of RecordSyncQueueEntity))
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      entities.RecordSyncQueueEntities.AddRange(queueItems)
      entities.SaveChanges()
    End Using
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageLackingIntegrationTesting)>
  Public Sub AddHistoricalIndexQueueItems(queueItems As List(Of HistoricalIndexRecordSyncQueueEntity))
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      entities.HistoricalIndexRecordSyncQueueEntities.AddRange(queueItems)
      entities.SaveChanges()
    End Using
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageForGeneralDataAccessMethods)>
  Public Sub DeleteQueueItem(queueRecord As RecordSyncQueueEntity)
    Dim deleteRecord As RecordSyncQueueEntity
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      If queueRecord.TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeDocumentMetaDataTypeId Then
        deleteRecord =
            (From recordSyncQueueEntity In entities.RecordSyncQueueEntities
             Where recordSyncQueueEntity.DocumentID = queueRecord.DocumentID And
                   Not recordSyncQueueEntity.ImageID.HasValue
             Select recordSyncQueueEntity).SingleOrDefault
      ElseIf queueRecord.TypeID = RecordSyncQueueEntity.RecordSyncQueueTypeImageTypeId Then
        If queueRecord.ImageID.HasValue Then
          deleteRecord =
              (From recordSyncQueueEntity In entities.RecordSyncQueueEntities
               Where recordSyncQueueEntity.DocumentID = queueRecord.DocumentID And
                     recordSyncQueueEntity.ImageID = queueRecord.ImageID And
                     recordSyncQueueEntity.ImageID.HasValue
               Select recordSyncQueueEntity).SingleOrDefault
        End If
      End If
      ' Deleting nothing when no row matched means a missing row is not an error here.
      If deleteRecord IsNot Nothing Then
        entities.RecordSyncQueueEntities.Remove(deleteRecord)
        entities.SaveChanges()
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Loads the whole document queue table into memory, with no filter or ordering.
  ''' </summary>
  Public Function GetListOfSyncDocumentQueueItems() As List(Of RecordSyncQueueEntity)
    Dim results As New List(Of RecordSyncQueueEntity)
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      results = (From recordSyncQueueEntity In entities.RecordSyncQueueEntities
                 Select recordSyncQueueEntity).ToList
    End Using

    Return results
  End Function

  Public Function GetListOfSyncHistoricalIndexQueueItems() As List(Of HistoricalIndexRecordSyncQueueEntity)
    Dim results As New List(Of HistoricalIndexRecordSyncQueueEntity)
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      results = (From recordSyncQueueEntity In entities.HistoricalIndexRecordSyncQueueEntities
                 Select recordSyncQueueEntity).ToList
    End Using

    Return results
  End Function

  <ExcludeFromCodeCoverage(CodeCoverageForGeneralDataAccessMethods)>
  Public Sub RemoveDocumentSyncQueueRecords(queueRecordIds As List(Of Integer))
    Using entities As New DocuProDataContext(_connectionString)

      Dim deleteQueueRecords As List(Of RecordSyncQueueEntity) =
          (From recordSyncQueueEntity In entities.RecordSyncQueueEntities
           Where queueRecordIds.Contains(recordSyncQueueEntity.RecordSyncID)
           Select recordSyncQueueEntity).ToList()
      entities.RecordSyncQueueEntities.RemoveRange(deleteQueueRecords)
      entities.SaveChanges()
    End Using
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageForGeneralDataAccessMethods)>
  Public Sub RemoveHistoricalIndexSyncQueueRecords(queueRecordIds As List(Of Integer))
    Using entities As New DocuProDataContext(_connectionString)

      Dim deleteQueueRecords As List(Of HistoricalIndexRecordSyncQueueEntity) =
          (From syncQueueEntity In entities.HistoricalIndexRecordSyncQueueEntities
           Where queueRecordIds.Contains(syncQueueEntity.RecordSyncID)
           Select syncQueueEntity).ToList()
      entities.HistoricalIndexRecordSyncQueueEntities.RemoveRange(deleteQueueRecords)
      entities.SaveChanges()
    End Using
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageForGeneralDataAccessMethods)>
  Public Sub MarkHistoricalIndexSyncQueueItemAsChecked(syncQueueEntity As HistoricalIndexRecordSyncQueueEntity, queueRecordIds As List(Of Integer), message As String)
    Using entities As New DocuProDataContext(_connectionString)

      Dim deleteQueueRecords As List(Of HistoricalIndexRecordSyncQueueEntity) =
          (From recordSyncQueueEntity In entities.HistoricalIndexRecordSyncQueueEntities
           Where queueRecordIds.Contains(recordSyncQueueEntity.RecordSyncID) AndAlso recordSyncQueueEntity.RecordSyncID <> syncQueueEntity.RecordSyncID
           Select recordSyncQueueEntity).ToList()
      entities.HistoricalIndexRecordSyncQueueEntities.RemoveRange(deleteQueueRecords)
      ' The deletions are committed by their own save before the update, so a failure in the later
      ' save leaves them in place.
      entities.SaveChanges()

      Dim recordSyncQueueEntity1 As HistoricalIndexRecordSyncQueueEntity =
          (From recordSyncQueueEntity In entities.HistoricalIndexRecordSyncQueueEntities
           Where recordSyncQueueEntity.RecordSyncID = syncQueueEntity.RecordSyncID
           Select recordSyncQueueEntity).SingleOrDefault()

      ' Now is local server time.
      recordSyncQueueEntity1.LastCheckedDate = Now
      recordSyncQueueEntity1.ResponseMessage = message
      entities.SaveChanges()
    End Using
  End Sub

  <ExcludeFromCodeCoverage(CodeCoverageForGeneralDataAccessMethods)>
  Public Sub MarkDocumentSyncQueueItemAsChecked(queueRecord As RecordSyncQueueEntity, queueRecordIds As List(Of Integer), message As String)
    Using entities As New DocuProDataContext(_connectionString)

      Dim deleteQueueRecords As List(Of RecordSyncQueueEntity) =
          (From recordSyncQueueEntity In entities.RecordSyncQueueEntities
           Where queueRecordIds.Contains(recordSyncQueueEntity.RecordSyncID) AndAlso recordSyncQueueEntity.RecordSyncID <> queueRecord.RecordSyncID
           Select recordSyncQueueEntity).ToList()
      entities.RecordSyncQueueEntities.RemoveRange(deleteQueueRecords)
      entities.SaveChanges()

      Dim recordSyncQueueEntity1 As RecordSyncQueueEntity =
          (From recordSyncQueueEntity In entities.RecordSyncQueueEntities
           Where recordSyncQueueEntity.RecordSyncID = queueRecord.RecordSyncID
           Select recordSyncQueueEntity).SingleOrDefault()

      recordSyncQueueEntity1.LastCheckedDate = Now
      recordSyncQueueEntity1.ResponseMessage = message
      entities.SaveChanges()
    End Using
  End Sub

  ''' <summary>
  ''' Returns True when any event log entry for the document, other than the entry being ignored,
  ''' has a title containing "Flagged For Removal" or "Document Deleted".
  ''' </summary>
  Public Function IsDocFlaggedForiDocRemoval(documentID As Integer, eventLogIdToIgnore As Integer) As Boolean
    Using entities As DocuProDataContext = New DocuProDataContext(_connectionString)
      Return (From eventLogEntity In entities.EventLogEntities
              Where (eventLogEntity.Title.Contains("Flagged For Removal") Or
              eventLogEntity.Title.Contains("Document Deleted")) And
                    eventLogEntity.ItemId = documentID And
                    eventLogEntity.EntryId <> eventLogIdToIgnore
              Select eventLogEntity).Any()
    End Using
  End Function

  ''' <summary>
  ''' With no last sync time, every matching event log entry is returned. Otherwise only entries at
  ''' or after that time are returned, and the comparison is inclusive. Each entry becomes its own
  ''' Document, so a document with several removal entries appears more than once.
  ''' </summary>
  Public Function GetRemovalsForiDocSync(lastSyncDateTime As DateTime?) As List(Of DocuProCommon.iDocSync.Document)
    Dim removedDocuments As New List(Of DocuProCommon.iDocSync.Document)
    Using entities As New DocuProDataContext(_connectionString)
      Dim query = (From eventLogEntity In entities.EventLogEntities
                   Where eventLogEntity.Title.Contains("Flagged For Removal") Or eventLogEntity.Title.Contains("Document Deleted")
                   Select eventLogEntity)
      If lastSyncDateTime.HasValue Then
        ' Adding the Where before ToList keeps the date filter inside the database query.
        query = query.Where(Function(result) result.EventDateTime >= lastSyncDateTime.Value)
      End If

      For Each result In query.ToList
        removedDocuments.Add(New DocuProCommon.iDocSync.Document With {
                             .Number = _DetermineDocumentNumberForRemovalDocument(result.Details, result.Title),
                             .DocumentId = result.ItemId
                             })
      Next
    End Using

    Return removedDocuments
  End Function

  ''' <summary>
  ''' Only a title equal to "Flagged For Removal", ignoring case, takes the prefix-strip branch. Any
  ''' other title, including one that merely contains that phrase, takes the second space-separated
  ''' token of details. For example, "Flagged for iDoc Removal: ABC-1" gives "ABC-1". Details with a
  ''' single token give an empty string.
  ''' </summary>
  Private Function _DetermineDocumentNumberForRemovalDocument(details As String, title As String) As String
    Dim docNumber As String = String.Empty

    If title.Equals("Flagged For Removal", StringComparison.OrdinalIgnoreCase) Then
      ' Replace is case-sensitive, so the prefix is stripped only when its casing matches exactly.
      docNumber = details.Replace("Flagged for iDoc Removal:", String.Empty)
    Else
      Dim splitDetails = details.Split(" "c)
      If splitDetails.Length > 1 Then
        docNumber = splitDetails(1)
      End If
    End If

    ' Trim drops the space left after the stripped prefix, as well as any edge whitespace around
    ' the token.
    Return docNumber.Trim()
  End Function

End Class
End Namespace
