' Records and reads event log rows through a data context opened and disposed inside each method,
' built from the connection string set by the constructor. The add methods insert one or many
' entries and save them at once. The read methods find the latest license export date for a
' marriage license item, and list which user logged a given workflow task for each document id,
' querying the ids in batches.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.Entities
Imports SoldaZa.Data

Namespace DAL

    Public Class EventLogDal

        Private ReadOnly _connectionString As String

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConstructorOnlySetter)>
        Public Sub New()
            ' The parameterless constructor reads the primary connection string from the
            ' application settings; the other constructor takes any connection string the caller
            ' gives.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConstructorOnlySetter)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub


        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoSubLogic)>
        Public Sub AddEventLogEntity(eventLogEntity As EventLogEntity)

            Using context As New DocuProDataContext(_connectionString)
                context.EventLogEntities.Add(eventLogEntity)
                ' Nothing reaches the database until SaveChanges runs, so the new entries are
                ' written in this single save.
                context.SaveChanges()
            End Using

        End Sub


        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoSubLogic)>
        Public Sub AddEventLogEntities(entities As List(Of EventLogEntity))

            Using context As New DocuProDataContext(_connectionString)
                context.EventLogEntities.AddRange(entities)
                context.SaveChanges()
            End Using

        End Sub


        ''' <summary>
        ''' Returns Nothing when no matching export entry exists for the item.
        ''' </summary>
        Public Function GetLastExportDateForMarriageLicense(itemId As Integer) As Date?

            Dim result As Date? = Nothing

            Using context As New DocuProDataContext(_connectionString)
                Dim query = context.EventLogEntities.Where(Function(eventLogentity) eventLogentity.ItemId = itemId And eventLogentity.ItemType = ItemTypes.MarriageLicense And eventLogentity.Title.Contains("License Exported")) _
                        .OrderByDescending(Function(eventLogentity) eventLogentity.EntryId) _
                        .Select(Function(eventLogEntity) eventLogEntity).FirstOrDefault()

                If query IsNot Nothing Then
                    result = query.EventDateTime
                End If
            End Using

            Return result

        End Function

        ''' <summary>
        ''' The result has one row per matching log entry that has a joined user, so a document can
        ''' appear several times. An empty id list skips the loop and returns an empty list.
        ''' </summary>
        Public Function GetEventLogsIndexedByRecordsForDocumentIds(documentIds As List(Of Integer), workflowTaskId As WorkflowTaskKeys) As List(Of DocumentIndexedBy)

            Dim result As New List(Of DocumentIndexedBy)()

            Using context As New DocuProDataContext(_connectionString)

                Dim processQueue As New List(Of Integer)
                Dim totalItemsCount As Integer = documentIds.Count
                Dim currentProcessedItemsCount As Integer = 0

                processQueue.AddRange(documentIds)
                'Make sure that we are processing all of the items. We are going to handle the cull of 4000 basice parameters by getting down to 1000 parameters per chunk

                While currentProcessedItemsCount < totalItemsCount

                    ' With 2500 ids, the batches are 1000, 1000 and 500, which makes three
                    ' queries. The newest-first order holds only within each batch.
                    Dim itemsCurrentlyProcessed = processQueue.Take(1000).ToList()
                    Dim query = (From userEntity In context.UserEntities
                                 Join eventLogEntity In context.EventLogEntities.Where(Function(eventLogentity) eventLogentity.WorkflowTaskId = workflowTaskId And itemsCurrentlyProcessed.Contains(eventLogentity.ItemId)) On userEntity.UserId Equals eventLogEntity.UserId
                                 Order By eventLogEntity.EntryDateTime Descending
                                 Select New DocumentIndexedBy With {
                                      .DocumentId = eventLogEntity.ItemId,
                                     .IndexedByUsername = userEntity.UserName
                                 }).ToList()
                    result.AddRange(query)
                    currentProcessedItemsCount += itemsCurrentlyProcessed.Count
                    ' Removing the handled ids from the front lets the next Take(1000) start at
                    ' the next batch.
                    processQueue.RemoveRange(0, itemsCurrentlyProcessed.Count)
                End While

            End Using

            Return result

        End Function

    End Class

End Namespace
