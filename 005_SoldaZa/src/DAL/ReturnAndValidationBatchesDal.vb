' Reads and writes return and validation batches and their documents through an Entity Framework
' context. Every method opens its own DocuProDataContext from the stored connection string and
' disposes it before returning, so any entity handed back is detached from change tracking. Read
' methods list batches in a date range as combo box items, load one batch with its documents, and
' preview a batch's documents filtered by type. Write methods insert a batch, delete a batch by
' id, or delete a single document passed in by the caller.
Imports System.Data.Entity
Imports DocuProCommon.Arguments
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data

Namespace DAL
    Public Class ReturnAndValidationBatchesDal
#Region "members"
        ''' <summary>
        ''' Connection string for every context this class creates; it is set once by whichever
        ''' constructor runs.
        ''' </summary>
        Private ReadOnly _connectionString As String
#End Region


#Region "constructors"
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConstructorPropertiesOnly)>
        Public Sub New()
            ' Without an argument, the connection comes from the application's settings.
            _connectionString = My.Settings.PrimaryConnectionString

        End Sub


        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ConstructorPropertiesOnly)>
        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

#End Region


#Region "methods"
        ''' <summary>
        ''' Get a list of Batches based on the specified Criteria
        ''' </summary>
        ''' <param name="criteria">Criteria to search for</param>
        ''' <returns>A list of Batches</returns>
        Public Function GetBatchListing(criteria As ReturnAndValidationBatchCriteria) As List(Of StandardComboBoxItem)
            Dim result As List(Of StandardComboBoxItem)
            Using context As New DocuProDataContext(_connectionString)
                With context.ReturnValidationBatchEntities
                    ' Both date bounds are inclusive, and only BatchId and Timestamp are
                    ' projected, so full batch rows are not loaded.
                    Dim batchInfoQuery = From batch In .Where(Function(b) b.Timestamp >= criteria.StartDate And
                                                                       b.Timestamp <= criteria.EndDate)
                                         Select batch.BatchId, batch.Timestamp

                    ' ToList runs the query here, so the display text below is built in memory,
                    ' where ToShortDateString can be called.
                    Dim sortedBatchInfo = batchInfoQuery.OrderBy(Function(item) item.BatchId).ToList()

                    ' A batch with id 42 is shown as "Batch #42 - Date: " followed by its
                    ' timestamp's short date in the current culture, with 42 as its value.
                    result = (From info In sortedBatchInfo
                              Select New StandardComboBoxItem With {
                                        .Value = info.BatchId,
                                        .DisplayText = $"Batch #{info.BatchId.ToString()} - Date: {info.Timestamp.ToShortDateString()}"
                                        }).ToList()

                End With
            End Using

            Return result
        End Function


        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseTransaction)>
        Public Function GetBatchEntityWithDocuments(batchId As Integer) As ReturnValidationBatchEntity
            Dim result As ReturnValidationBatchEntity
            Using context As New DocuProDataContext(_connectionString)
                With context.ReturnValidationBatchEntities
                    ' Include eager-loads the BatchDocuments navigation, so the documents stay
                    ' usable after the context is disposed.
                    Dim query = (From be In .Where(Function(b) b.BatchId = batchId) Select be).Include("BatchDocuments")
                    ' SingleOrDefault returns Nothing when no batch has this id, and throws if
                    ' more than one row matches.
                    result = query.SingleOrDefault()
                End With
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Get the documents part of a Return or a Validate to be reversed.
        ''' </summary>
        ''' <param name="args">The arguments used to get the Batch Documents</param>
        ''' <returns>A list of Batch Documents</returns>
        Public Function GetBatchDocumentsForPreview(args As ReturnValidateBatchReversalPreviewArgs) As List(Of ReturnValidationBatchDocumentEntity)
            Dim result As List(Of ReturnValidationBatchDocumentEntity)
            Using context As New DocuProDataContext(_connectionString)
                With context.ReturnValidationBatchDocumentEntities
                    Dim query = .Where(Function(b) b.BatchId = args.BatchId)

                    ' The type filter applies only when exactly one reversal flag is set; when
                    ' both or neither are set, every document of the batch is kept.
                    If args.ReverseReturns AndAlso Not args.ReverseValidations Then
                        query = query.Where(Function(doc) doc.Type.Equals("Return"))
                    ElseIf args.ReverseValidations AndAlso Not args.ReverseReturns Then
                        query = query.Where(Function(doc) doc.Type.Equals("Validate"))
                    End If

                    ' Sorting by DocumentId before Take means the capped preview always holds the
                    ' lowest-numbered documents.
                    If Not args.ReturnAll Then
                        'we limit the number of documents we can load to 100
                        result = (From be In query Order By be.DocumentId Select be).Take(100).ToList()
                    Else
                        result = (From be In query Order By be.DocumentId Select be).ToList()
                    End If

                End With
            End Using

            Return result
        End Function


        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseTransaction)>
        Public Sub RemoveBatch(batchId As Integer)

            Using context As New DocuProDataContext(_connectionString)
                With context.ReturnValidationBatchEntities
                    Dim query = From be In .Where(Function(b) b.BatchId = batchId) Select be
                    ' An unknown id is ignored and nothing is saved.
                    Dim batch = query.SingleOrDefault()
                    If batch IsNot Nothing Then
                        context.ReturnValidationBatchEntities.Remove(batch)
                        context.SaveChanges()
                    End If
                End With
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseTransaction)>
        Public Sub RemoveBatchDocument(batchDocument As ReturnValidationBatchDocumentEntity)
            Using context As New DocuProDataContext(_connectionString)
                ' Attaching and marking the entity Deleted removes its row by key without loading
                ' it first, so the passed entity must carry a valid key.
                context.ReturnValidationBatchDocumentEntities.Attach(batchDocument)
                context.Entry(batchDocument).State = EntityState.Deleted
                context.SaveChanges()
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseTransaction)>
        Public Sub SaveBatchEntity(batchEntity As ReturnValidationBatchEntity)
            Using context As New DocuProDataContext(_connectionString)
                ' Add marks the batch as new, together with any untracked entities reachable from
                ' it, and SaveChanges inserts them.
                context.ReturnValidationBatchEntities.Add(batchEntity)
                context.SaveChanges()
            End Using
        End Sub

#End Region

    End Class
End Namespace
