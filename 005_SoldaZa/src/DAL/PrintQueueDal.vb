' Reads and writes print queues and their items through Entity Framework, opening a new
' DocuProDataContext in every database call so no tracked state is kept between calls. Queries
' that return queues eager-load their items with Include, so callers get the items on the returned
' object. Both update paths load the stored queue, copy its header fields, and then compare
' incoming items with stored ones by PrintQueueItemID. An ID of 0 marks a new item, a stored ID
' missing from the input is deleted, and a matching ID is copied field by field through
' SyncPrintQueueItemEntities, all in a single SaveChanges. AddItemToPrintQueue and
' RemoveItemFromPrintQueue only change the in-memory collection, so they reach the database only
' when a context tracking that queue saves.
Imports System.Data.Entity
Imports SoldaZa.Data
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.Core.Attributes
Imports MoreLinq
Imports DocuProCommon.Enums
Namespace DAL
Public Class PrintQueueDal
    ''' <summary>
    ''' Every method builds and disposes its own context from this string, so entities returned to
    ''' callers are no longer tracked by any context.
    ''' </summary>
    Private ReadOnly _connectionString As String

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALConstructor)>
    Public Sub New()
        ' Falls back to the connection string in the application settings; the other constructor
        ' takes one from the caller.
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DALConstructor)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.StraightThroughDALInsert)>
    Public Sub AddPrintQueueEntity(newPrintQueueEntity As PrintQueueEntity)
        Using ctx = New DocuProDataContext(_connectionString)
            ctx.PrintQueueEntities.Add(newPrintQueueEntity)
            ctx.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Only appends to the navigation collection and touches no context; the item is inserted only
    ''' if the queue is tracked by a context that later calls SaveChanges, as in the update methods
    ''' below.
    ''' </summary>
    Public Sub AddItemToPrintQueue(entityToAddTo As PrintQueueEntity, itemToAdd As PrintQueueItemEntity)
        entityToAddTo.PrintQueueItems.Add(itemToAdd)
    End Sub


    Public Sub DeletePrintQueue(printQueueId As Long)
        Using ctx = New DocuProDataContext(_connectionString)
            ' Include loads the items in the same query, so the items can be marked for removal
            ' before the queue itself; SingleOrDefault throws if more than one queue has this ID.
            Dim printQueue = (From printQueueEntity In ctx.PrintQueueEntities
                             Where printQueueEntity.PrintQueueID = printQueueId
                             Select printQueueEntity).Include(Function(result) result.PrintQueueItems).SingleOrDefault()

            ' An unknown ID is ignored and nothing is saved.
            If printQueue Is Nothing Then Return

            If printQueue.PrintQueueItems.Any() Then ctx.PrintQueueItemEntities.RemoveRange(printQueue.PrintQueueItems)

            If printQueue IsNot Nothing Then ctx.PrintQueueEntities.Remove(printQueue)

            ctx.SaveChanges()
        End Using
    End Sub


    Public Sub DeletePrintQueueItemById(printQueueItemId As Integer)
        Using ctx = New DocuProDataContext(_connectionString)
            ' EF turns the {0} placeholder into a database parameter holding printQueueItemId, and
            ' the row is deleted without loading it first; an ID that matches no row just affects
            ' zero rows.
            Dim query = "DELETE FROM PrintQueueItems where PrintQueueItemID = {0}"
            ctx.Database.ExecuteSqlCommand(query, printQueueItemId)
        End Using

    End Sub


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.StraightThroughDALDelete)>
    Public Sub DeletePrintQueueItem(printQueueItem As PrintQueueItemEntity)
        Using ctx = New DocuProDataContext(_connectionString)
            ' Attaching and then setting the state to Deleted issues the DELETE from the key
            ' alone, without a read, so the passed entity must carry a valid PrintQueueItemID.
            ctx.PrintQueueItemEntities.Attach(printQueueItem)
            ctx.Entry(printQueueItem).State = EntityState.Deleted
            ctx.SaveChanges()
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.StraightThroughDALRead)>
    Public Function GetPrintQueue(printQueueId As Long) As PrintQueueEntity
        Using ctx = New DocuProDataContext(_connectionString)
            ' FirstOrDefault returns Nothing for an unknown ID; the items are loaded eagerly, so
            ' they are still reachable after the context is disposed.
            Dim printQueue = (From printQueueEntity In ctx.PrintQueueEntities
                             Where printQueueEntity.PrintQueueID = printQueueId
                             Select printQueueEntity).Include(Function(result) result.PrintQueueItems).FirstOrDefault()

            Return printQueue
        End Using
    End Function

    Public Function GetOpenPrintQueueEntity(userId As Integer, workstation As String) As PrintQueueEntity
        Using ctx = New DocuProDataContext(_connectionString)
            ' SingleOrDefault expects at most one Open queue per user and workstation and throws
            ' if the data holds two.
            Dim printQueue = (From printQueueEntity In ctx.PrintQueueEntities
                             Where printQueueEntity.UserID = userId And printQueueEntity.Workstation = workstation And
                                printQueueEntity.PrintQueueStatusID = DocuProCommon.Enums.PrintQueueStatusEnum.Open
                             Select printQueueEntity).Include(Function(result) result.PrintQueueItems).SingleOrDefault()

            Return printQueue
        End Using
    End Function


    ''' <summary>
    ''' Gets the print queues that match the criteria's status, user and workstation (each filter
    ''' optional), ordered by id, with their items.
    ''' </summary>
    Public Function GetPrintQueues(criteria As DocuProCommon.Criteria.PrintQueueCriteria) As List(Of PrintQueue)
        Using ctx = New DocuProDataContext(_connectionString)
            ' The filters below are added only when set and then combined into a single SQL WHERE
            ' clause, so an empty criteria object returns every queue.
            Dim printQueues = From printQueueEntity In ctx.PrintQueueEntities.Include(Function(result) result.PrintQueueItems)

            If criteria.StatusFilter.HasValue Then
                ' The enum value is copied into a local Integer first, so the lambda compares
                ' against a plain captured value. For example, StatusFilter = Open with
                ' UserIdFilter = 7 and a blank workstation returns user 7's open queues on any
                ' workstation.
                Dim statusId = CInt(criteria.StatusFilter.Value)
                printQueues = printQueues.Where(Function(queue) queue.PrintQueueStatusID = statusId)
            End If

            If criteria.UserIdFilter.HasValue Then
                Dim userId = criteria.UserIdFilter.Value
                printQueues = printQueues.Where(Function(queue) queue.UserID = userId)
            End If

            If Not String.IsNullOrWhiteSpace(criteria.WorkstationFilter) Then
                Dim workstation = criteria.WorkstationFilter
                printQueues = printQueues.Where(Function(queue) queue.Workstation = workstation)
            End If

            ' Sorting runs in SQL, and ToList runs the query before Select, so building the
            ' PrintQueue and PrintQueueItem objects happens in memory rather than being translated
            ' to SQL.
            Return printQueues.OrderBy(Function(queue) queue.PrintQueueID).ToList().Select(Function(queue) New PrintQueue With {
                .PrintQueueID = queue.PrintQueueID,
                .PrintQueueStatusID = queue.PrintQueueStatusID,
                .UserID = queue.UserID,
                .Workstation = queue.Workstation,
                .ConfirmationName = queue.ConfirmationName,
                .Notes = queue.Notes,
                .ReceiptID = queue.ReceiptID,
                .SubmittedByID = queue.SubmittedByID,
                .SubmittedDate = queue.SubmittedDate,
                .PrintQueueItems = queue.PrintQueueItems.Select(Function(item) New PrintQueueItem With {
                    .PrintQueueItemID = item.PrintQueueItemID,
                    .PrintQueueID = item.PrintQueueID,
                    .DocumentID = item.DocumentID,
                    .Description = item.Description,
                    .Pages = item.Pages,
                    .NumberOfPages = item.NumberOfPages,
                    .Amount = item.Amount,
                    .RequiresCertification = item.RequiresCertification,
                    .DateStamp = item.DateStamp,
                    .Printed = item.Printed}).ToList()}).ToList()
        End Using
    End Function

    Public Function GetPrintQueueItems(printQueueId As Long) As List(Of PrintQueueItemEntity)
        Using ctx = New DocuProDataContext(_connectionString)
            ' Unlike the queue reads, this returns bare item entities filtered by their foreign
            ' key, with no Include.
            Dim printQueueItems = From printQueueItemEntity In ctx.PrintQueueItemEntities
                                     Where printQueueItemEntity.PrintQueueID = printQueueId

            Return printQueueItems.ToList()
        End Using
    End Function

    Public Function GetPrintQueueItemsRelatedToDocument(documentId As Integer) As List(Of PrintQueueItemEntity)
        Using ctx = New DocuProDataContext(_connectionString)
            ' ToList runs the query first, so the MoreLinq DistinctBy runs in memory, keeping the
            ' first item for each PrintQueueItemID.
            Dim printQueueItems = (From printQueueItemEntity In ctx.PrintQueueItemEntities
                                     Where printQueueItemEntity.DocumentID = documentId).ToList().DistinctBy(Function(item) item.PrintQueueItemID)


            Return printQueueItems.ToList()
        End Using
    End Function

    Public Sub UpdatePrintQueueEntity(entityToUpdate As PrintQueueEntity)
        Using ctx = New DocuProDataContext(_connectionString)
            ' The stored queue is loaded with its items so the tracked collection can be compared
            ' with the incoming one.
            Dim printQueueEntity = (From queueEntity In ctx.PrintQueueEntities
                                    Where queueEntity.PrintQueueID = entityToUpdate.PrintQueueID).Include(Function(queue) queue.PrintQueueItems).SingleOrDefault()

            If printQueueEntity Is Nothing Then
                Return
            End If

            ' Header fields are copied onto the tracked entity, so EF writes only the columns
            ' whose values change.
            printQueueEntity.PrintQueueStatusID = entityToUpdate.PrintQueueStatusID
            printQueueEntity.Workstation = entityToUpdate.Workstation
            printQueueEntity.ConfirmationName = entityToUpdate.ConfirmationName
            printQueueEntity.Notes = entityToUpdate.Notes
            printQueueEntity.ReceiptID = entityToUpdate.ReceiptID
            printQueueEntity.SubmittedByID = entityToUpdate.SubmittedByID
            printQueueEntity.SubmittedDate = entityToUpdate.SubmittedDate
            printQueueEntity.UserID = entityToUpdate.UserID
            printQueueEntity.SelfCheckout = entityToUpdate.SelfCheckout

            ' This ID list also holds 0 for every new incoming item; stored items have non-zero
            ' keys, so those zeros match none of them.
            Dim newPrintQueueItemIds = (From newItems In entityToUpdate.PrintQueueItems Select newItems.PrintQueueItemID).ToList()

            Dim newItemEntities = entityToUpdate.PrintQueueItems.Where(Function(item) item.PrintQueueItemID = 0).ToList()

            ' Each list is built with ToList before the loops change PrintQueueItems, because
            ' changing a collection while it is being enumerated throws. Example: stored IDs 5 and
            ' 6 with incoming IDs 6 and 0 means item 0 is added, item 5 is removed, and item 6 is
            ' synced.
            Dim itemEntitiesToRemove = printQueueEntity.PrintQueueItems.Where(Function(entity) Not entityToUpdate.PrintQueueItems.Any(Function(item) item.PrintQueueItemID = entity.PrintQueueItemID)).ToList()

            Dim existingEntitiesToUpdate = printQueueEntity.PrintQueueItems.Where(Function(entity) newPrintQueueItemIds.Contains(entity.PrintQueueItemID)).ToList()

            For Each newItem In newItemEntities
                AddItemToPrintQueue(printQueueEntity, newItem)
            Next

            For Each removeItem In itemEntitiesToRemove
                RemoveItemFromPrintQueue(printQueueEntity, removeItem)
                ' Taking the item out of the collection only breaks its link to the queue; Remove
                ' on the set marks the row itself for deletion.
                ctx.PrintQueueItemEntities.Remove(removeItem)
            Next

            For Each existingItem In existingEntitiesToUpdate
                ' Existing items were chosen by their IDs being in the incoming list, so a match
                ' is expected; the null check just skips the item if none is found.
                Dim updatedItem = entityToUpdate.PrintQueueItems.FirstOrDefault(Function(item) item.PrintQueueItemID = existingItem.PrintQueueItemID)

                If updatedItem Is Nothing Then
                    Continue For
                End If

                ' Syncing writes onto the tracked stored entity rather than attaching the incoming
                ' one, so EF sees these as changes to a loaded row.
                SyncPrintQueueItemEntities(existingItem, updatedItem)
            Next

            ' Header changes, inserts, deletes and item updates are all saved together in this
            ' single call.
            ctx.SaveChanges()
        End Using
    End Sub


    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.StraightThroughDALUpdate)>
    Public Sub UpdatePrintQueueItemEntity(printQueueItemEntity As PrintQueueItemEntity)
        Using ctx = New DocuProDataContext(_connectionString)

            ' The stored row is loaded and tracked first, and an ID with no match is ignored
            ' without error.
            Dim entityToSync = (From entity In ctx.PrintQueueItemEntities
                                Where entity.PrintQueueItemID = printQueueItemEntity.PrintQueueItemID).SingleOrDefault()

            If entityToSync Is Nothing Then
                Return
            End If

            SyncPrintQueueItemEntities(entityToSync, printQueueItemEntity)

            ctx.SaveChanges()
        End Using
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.StraightThroughDALUpdate)>
    Public Sub UpdatePrintQueueItem(printQueueItem As PrintQueueItem)
        Using ctx = New DocuProDataContext(_connectionString)
            ' The translated entity is detached; marking it Modified writes every mapped column
            ' from the passed object without reading the row first.
            Dim entity = _TranslatePrintQueueItemToEntity(printQueueItem)

            ctx.PrintQueueItemEntities.Attach(entity)
            ctx.Entry(entity).State = EntityState.Modified

            ctx.SaveChanges()
        End Using
    End Sub

    Public Sub UpdatePrintQueue(queueItem As PrintQueue)
        Using ctx = New DocuProDataContext(_connectionString)
            ' Same compare-and-sync flow as UpdatePrintQueueEntity, except that the input is the
            ' PrintQueue object and each item is turned into an entity before it is added or
            ' synced.
            Dim printQueueEntity = (From queueEntity In ctx.PrintQueueEntities
                                Where queueEntity.PrintQueueID = queueItem.PrintQueueID
                                ).Include(Function(queue) queue.PrintQueueItems).SingleOrDefault()

            If printQueueEntity Is Nothing Then
                Return
            End If

            printQueueEntity.PrintQueueStatusID = queueItem.PrintQueueStatusID
            printQueueEntity.Workstation = queueItem.Workstation
            printQueueEntity.ConfirmationName = queueItem.ConfirmationName
            printQueueEntity.Notes = queueItem.Notes
            printQueueEntity.ReceiptID = queueItem.ReceiptID
            printQueueEntity.SubmittedByID = queueItem.SubmittedByID
            printQueueEntity.SubmittedDate = queueItem.SubmittedDate
            printQueueEntity.UserID = queueItem.UserID

            Dim newPrintQueueItemIds = (From newItems In queueItem.PrintQueueItems Select newItems.PrintQueueItemID).ToList()

            Dim newItemEntities = (From item In queueItem.PrintQueueItems
                                  Where item.PrintQueueItemID = 0).ToList()

            ' Stored items whose IDs are missing from the incoming list are the ones deleted.
            Dim itemEntitiesToRemove = (From entity In printQueueEntity.PrintQueueItems
                                        Where Not newPrintQueueItemIds.Contains(entity.PrintQueueItemID)).ToList()

            Dim existingEntitiesToUpdate = (From entity In printQueueEntity.PrintQueueItems
                                           Where newPrintQueueItemIds.Contains(entity.PrintQueueItemID)).ToList()

            For Each newItem In newItemEntities
                ' New items keep ID 0 when translated, so the database assigns their keys on save.
                Dim newItemEntity = _TranslatePrintQueueItemToEntity(newItem)
                AddItemToPrintQueue(printQueueEntity, newItemEntity)
            Next

            For Each removeItem In itemEntitiesToRemove
                RemoveItemFromPrintQueue(printQueueEntity, removeItem)
                ctx.PrintQueueItemEntities.Remove(removeItem)
            Next

            For Each existingItem In existingEntitiesToUpdate
                ' SingleOrDefault throws if the incoming queue holds two items with this same ID.
                Dim updatedItem = (From item In queueItem.PrintQueueItems
                                               Where item.PrintQueueItemID = existingItem.PrintQueueItemID).SingleOrDefault()

                If updatedItem Is Nothing Then
                    Continue For
                End If

                Dim updatedItemEntity = _TranslatePrintQueueItemToEntity(updatedItem)

                SyncPrintQueueItemEntities(existingItem, updatedItemEntity)
            Next
            ctx.SaveChanges()
        End Using
    End Sub

    Public Sub RemoveItemFromPrintQueue(entityToRemoveFrom As PrintQueueEntity, itemToRemove As PrintQueueItemEntity)
        ' Matching is by PrintQueueItemID, so a different instance with the same ID still removes
        ' the entity held in the collection; an item not in the queue is ignored.
        Dim entityToRemove = entityToRemoveFrom.PrintQueueItems.SingleOrDefault(Function(item) item.PrintQueueItemID = itemToRemove.PrintQueueItemID)
        If entityToRemove Is Nothing Then
            Return
        End If

        entityToRemoveFrom.PrintQueueItems.Remove(entityToRemove)
    End Sub

    ''' <summary>
    ''' Copies only the data fields; PrintQueueItemID and PrintQueueID are left as they are, so this
    ''' cannot move an item to another queue or change its key.
    ''' </summary>
    Public Sub SyncPrintQueueItemEntities(itemEntityToUpdate As PrintQueueItemEntity, entityToUpdateFrom As PrintQueueItemEntity)
        itemEntityToUpdate.Amount = entityToUpdateFrom.Amount
        itemEntityToUpdate.DocumentID = entityToUpdateFrom.DocumentID
        itemEntityToUpdate.Pages = entityToUpdateFrom.Pages
        itemEntityToUpdate.NumberOfPages = entityToUpdateFrom.NumberOfPages
        itemEntityToUpdate.RequiresCertification = entityToUpdateFrom.RequiresCertification
        itemEntityToUpdate.Description = entityToUpdateFrom.Description
        itemEntityToUpdate.DateStamp = entityToUpdateFrom.DateStamp
        itemEntityToUpdate.Printed = entityToUpdateFrom.Printed
    End Sub

    ''' <summary>
    ''' Builds a new entity from the object, including its key and queue ID, which is why
    ''' UpdatePrintQueueItem can attach the result as an existing row.
    ''' </summary>
    Private Function _TranslatePrintQueueItemToEntity(printQueueItem As PrintQueueItem) As PrintQueueItemEntity
        Dim entity = New PrintQueueItemEntity()
        entity.PrintQueueItemID = printQueueItem.PrintQueueItemID
        entity.DocumentID = printQueueItem.DocumentID
        entity.NumberOfPages = printQueueItem.NumberOfPages
        entity.Printed = printQueueItem.Printed
        entity.Amount = printQueueItem.Amount
        entity.DateStamp = printQueueItem.DateStamp
        entity.Description = printQueueItem.Description
        entity.Pages = printQueueItem.Pages
        entity.PrintQueueID = printQueueItem.PrintQueueID
        entity.RequiresCertification = printQueueItem.RequiresCertification

        Return entity
    End Function

    Public Function GetPrintQueueTotal(printQueueId As Long) As Decimal
        Using ctx = New DocuProDataContext(_connectionString)
            ' The sum is computed in SQL; with no matching items it comes back as Nothing instead
            ' of 0.
            Dim total = (From printQueueItemEntity In ctx.PrintQueueItemEntities
                Where printQueueItemEntity.PrintQueueID = printQueueId).Sum(Function(result) result.Amount)

            ' Example: items of 2.50 and 1.25 give 3.75, while a queue with no items gives 0
            ' instead of Nothing.
            Return If(total.HasValue, total.Value, 0D)
        End Using


    End Function
End Class
End Namespace
