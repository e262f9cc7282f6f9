Imports System.Data.Entity
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.iDocSync
Imports SoldaZa.Data
Imports MoreLinq

Namespace DAL
    Partial Public Class iDocExportDal

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThrough)>
        Public Function GetClassesForDocuments(documentIds As List(Of Integer)) As List(Of DocumentClass)
            Dim classes As New List(Of DocumentClass)
            Using ctx As New DocuProDataContext(_connectionString)
                Dim itemCount = documentIds.Count
                Dim currentNumber = 0
                Dim limiter As New List(Of Integer)
                limiter.AddRange(documentIds)
                While (currentNumber < itemCount)
                    ' Batches of 1000 keep each Contains list, sent to the database as an IN list,
                    ' bounded. For example, 2500 ids run as 1000, 1000 and 500. An empty list
                    ' skips the loop and returns an empty list.
                    Dim batchDocumentIds = limiter.Take(1000).ToList
                    currentNumber += batchDocumentIds.Count
                    ' Only the local copy is trimmed, so the caller's list stays unchanged.
                    limiter.RemoveRange(0, batchDocumentIds.Count)
                    Dim query = From docClass In ctx.DocumentClassEntities
                                Join foundClass In ctx.ClassEntities On docClass.ClassId Equals foundClass.ClassId
                                Order By docClass.DocumentId
                                Where batchDocumentIds.Contains(docClass.DocumentId)
                                Select New DocumentClass With {
                                    .ClassId = docClass.ClassId,
                                    .DocumentId = docClass.DocumentId.Value,
                                    .Name = If(foundClass Is Nothing, String.Empty, foundClass.ClassName)
                                }
                    classes.AddRange(query.DistinctBy(Function(item) item.ClassId).ToList)
                End While
            End Using
            Return classes
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.PassThrough)>
        Public Function GetFeesForDocuments(documentIds As List(Of Integer)) As List(Of DocumentFees)
            ' Rows are anonymous objects, so DocumentId and Amount are read late-bound below.
            Dim transactions = New List(Of Object)

            Using ctx As New DocuProDataContext(_connectionString)
                Dim limiter As New List(Of Integer)
                Dim itemCount = documentIds.Count
                Dim currentCount = 0
                limiter.AddRange(documentIds)
                While (currentCount < itemCount)
                    Dim transactionDocumentIds = limiter.Take(1000).ToList
                    currentCount += transactionDocumentIds.Count
                    limiter.RemoveRange(0, transactionDocumentIds.Count)
                    Dim query = From transactionEntity In ctx.TransactionEntities
                            Where transactionDocumentIds.Contains(transactionEntity.DocumentId) _
                                  And transactionEntity.PaymentType = "Charge" _
                                  And (Not transactionEntity.Void.HasValue OrElse Not transactionEntity.Void.Value)
                            Select New With {
                                .DocumentId = transactionEntity.DocumentId,
                                .Amount = transactionEntity.Amount
                            }
                    transactions.AddRange(query.ToList)
                End While
            End Using

            Dim groupings = transactions.GroupBy(Function(result) result.DocumentId).ToList
            Dim fees = groupings.Select(Function(grouping)
                                            Return New DocumentFees With {
                                                .Total = Math.Abs(grouping.Sum(Function(item) CDec(item.Amount))),
                                                .DocumentId = CInt(grouping.Key)
                                            }
                                        End Function).ToList


            Return fees
        End Function

        ''' <summary>
        ''' For a "Flagged For Removal" title (any case), "Flagged for iDoc Removal: 123" gives
        ''' "123". Any other title gives the second space-separated word of details, or empty when
        ''' there is none.
        ''' </summary>
        Private Function _DetermineDocumentNumberForRemovalDocument(ByVal details As String, ByVal title As String) As String
            Dim result As String = String.Empty
            If title.Equals("Flagged For Removal", StringComparison.OrdinalIgnoreCase) Then
                ' Unlike the title check, this replace is case-sensitive.
                result = details.Replace("Flagged for iDoc Removal:", String.Empty)
            Else
                Dim detailsSplit = details.Split(" "c)

                If detailsSplit.Length > 1 Then
                    result = detailsSplit(1)
                End If
            End If
            Return result.Trim
        End Function

    End Class

End Namespace
