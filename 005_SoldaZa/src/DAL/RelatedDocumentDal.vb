' Reads and writes links between documents, with a new data context opened for each call from the
' stored connection string. It adds, checks and removes single links, and builds export lists of
' links in both directions through a batching helper. It also fills removal report items with the
' numbers of the documents that list them. That fill runs in parallel and can be stopped by an
' aggregator event. It subscribes before the run, unsubscribes in its Finally, and shares the
' token source field with the cancel handler.
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Attributes
Imports System.Data.Entity
Imports System.Threading
Imports Microsoft.Practices.Prism.Events
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.Events
Imports DocuProCommon.Enums
Imports SoldaZa.Data

Namespace DAL
    Public Class RelatedDocumentDal

        Private ReadOnly _connectionString As String
        Private _isCancellingSVQReport As Boolean

        ''' <summary>
        ''' Created fresh for each fill run and disposed when that run ends; the cancel handler
        ''' reaches the current run only through this field.
        ''' </summary>
        Private _cts As CancellationTokenSource

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DalConstructor)>
        Public Sub New()
            ' The parameterless constructor uses the configured primary database; the other
            ' constructor lets callers point at any database.
            _connectionString = My.Settings.PrimaryConnectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DalConstructor)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LoadData)>
        Public Sub AddRelatedDocumentEntity(relatedDocument As RelatedDocumentEntity)

            Using db As New DocuProDataContext(_connectionString)

                db.RelatedDocumentEntities.Add(relatedDocument)

                ' The entity is only inserted when SaveChanges runs; until then the context just
                ' tracks it as added.
                db.SaveChanges()

            End Using

        End Sub

        Public Function RelatedExists(documentId As Integer, relatedId As Integer) As Boolean

            Dim exists As Boolean

            Using db As New DocuProDataContext(_connectionString)

                ' Matches one direction only: with a stored link (5, 9), RelatedExists(5, 9) is
                ' True but RelatedExists(9, 5) is False.
                exists = db.RelatedDocumentEntities.Any(Function(relatedDocuments) relatedDocuments.DocumentId = documentId And relatedDocuments.RelatedDocumentId = relatedId)

            End Using

            Return exists

        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.RevisedLoadData)>
        Public Sub RemoveRelatedDocumentRecord(documentId As Integer, relatedDocNumber As String)

            Using db As New DocuProDataContext(_connectionString)

                ' The match is on the related document's number, not its id. SingleOrDefault
                ' throws if more than one row has that number for the document.
                Dim relatedDocumentEntity = (From rde In db.RelatedDocumentEntities
                                             Where rde.DocumentId = documentId And rde.RelatedDocumentNumber = relatedDocNumber
                                             Select rde).SingleOrDefault

                ' When nothing matches, the call does nothing and does not save.
                If relatedDocumentEntity IsNot Nothing Then
                    db.RelatedDocumentEntities.Remove(relatedDocumentEntity)
                    db.SaveChanges()
                End If

            End Using

        End Sub

        ''' <summary>
        ''' The documents that list any of the given documents as related, in batches of at most 1000
        ''' ids: DocumentId is the listed document, RelatedDocumentId the one that lists it.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LoadData)>
        Public Function GetRelatedFromDocumentsByDocumentId(documentIds As List(Of Integer)) As List(Of DocuProCommon.Export.RelatedFromDocument)
            ' The helper hands each batch to this lambda with its own context. Rows with a null id
            ' on either side are skipped, and the two columns are swapped: a stored row (7, 3)
            ' with 3 requested comes back as DocumentId 3, RelatedDocumentId 7.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(db, collectedIds)
                    Return From rde In db.RelatedDocumentEntities
                           Where rde.RelatedDocumentId.HasValue AndAlso rde.DocumentId.HasValue AndAlso collectedIds.Contains(rde.RelatedDocumentId.Value)
                           Order By rde.RelatedDocumentId, rde.DocumentId
                           Select New DocuProCommon.Export.RelatedFromDocument With {
                               .DocumentId = rde.RelatedDocumentId.Value,
                               .RelatedDocumentId = rde.DocumentId.Value}
                End Function)
        End Function

        ''' <summary>
        ''' The documents that the given documents list as related and that are in the system, in
        ''' batches of at most 1000 ids: DocumentId is the listing document, RelatedDocumentId the
        ''' listed one.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LoadData)>
        Public Function GetRelatedToDocumentsByDocumentIdForExport(documentIds As List(Of Integer)) As List(Of DocuProCommon.Export.RelatedToDocument)
            ' Rows are ordered by SortOrder within each document, so the export keeps each
            ' document's stored listing order.
            Return ForEachThousandDocuments(_connectionString, documentIds, Function(db, collectedIds)
                    Return From rde In db.RelatedDocumentEntities
                           Where rde.DocumentId.HasValue AndAlso rde.RelatedDocumentId.HasValue AndAlso collectedIds.Contains(rde.DocumentId.Value)
                           Order By rde.DocumentId, rde.SortOrder
                           Select New DocuProCommon.Export.RelatedToDocument With {
                               .DocumentId = rde.DocumentId.Value,
                               .RelatedDocumentId = rde.RelatedDocumentId.Value}
                End Function)
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Events)>
        Public Sub PopulateSVQRemovalsRelatedDocs(ByRef svqRemovalItems As List(Of SVQRemovalItem))

            ' Subscribing before the parallel run starts lets a cancel event raised during the run
            ' reach the handler.
            DocuProEventAggregator.GetEvent(Of SVQRemovalReportBackgroundWorkerCancelled)().Subscribe(AddressOf _ReversalProcessCancelled)

            _cts = New CancellationTokenSource()

            Try

                ' Each item runs on a worker thread and opens its own context, because a data
                ' context must not be shared across threads. After the token is cancelled, the
                ' query throws OperationCanceledException, which is caught below. Items already
                ' filled keep their numbers.
                svqRemovalItems.AsParallel().WithCancellation(_cts.Token).ForAll(
                    Sub(removalItem)

                        Using db As New DocuProDataContext(_connectionString)

                            Dim documentId As Integer = removalItem.DocumentID

                            ' Finds the links where this item is the listed document, so each
                            ' document that lists it adds its number.
                            Dim relatedDocumentEntities = (From rde In db.RelatedDocumentEntities
                                                           Where rde.RelatedDocumentId = documentId
                                                           Select rde).ToList

                            For Each rde In relatedDocumentEntities

                                Dim docEntity = db.DocumentEntities.Find(rde.DocumentId)
                                Dim NB_RMRD_RelatedNumber = docEntity.DocumentNumber

                                ' The first number is written as is, and later ones are joined
                                ' with ", ". If item 9 is listed by documents numbered A and B and
                                ' starts empty, it ends as "A, B". If it already held "X", it ends
                                ' as "X, A, B".
                                If String.IsNullOrWhiteSpace(removalItem.RelatedDocNumber) Then
                                    removalItem.RelatedDocNumber = NB_RMRD_RelatedNumber
                                Else
                                    removalItem.RelatedDocNumber = $"{removalItem.RelatedDocNumber}, {NB_RMRD_RelatedNumber}"
                                End If

                            Next

                        End Using

                    End Sub)

            Catch ex As OperationCanceledException

            Finally
                ' Runs whether the fill completes, is cancelled or throws, so each run releases
                ' its token and its subscription.
                _cts.Dispose()

                DocuProEventAggregator.GetEvent(Of SVQRemovalReportBackgroundWorkerCancelled)().Unsubscribe(AddressOf _ReversalProcessCancelled)
            End Try

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.RevisedLoadData)>
        Private Sub _ReversalProcessCancelled(obj As Boolean)

            ' Do Cancel Your Stuff...
            _cts.Cancel()

            ' Unsubscribing right after cancelling keeps a repeated event from reaching the
            ' handler again. The fill method's Finally also unsubscribes once the run stops.
            DocuProEventAggregator.GetEvent(Of SVQRemovalReportBackgroundWorkerCancelled)().Unsubscribe(AddressOf _ReversalProcessCancelled)

        End Sub

    End Class
End Namespace
