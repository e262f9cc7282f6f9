' Receipt-related data access in which each method opens its own data context on the shared
' connection string, runs one LINQ query against the entity sets, and then either returns a yes/no
' answer or removes the matching rows and saves. Nothing is kept between calls except the
' connection string, so the methods can be called in any order. DeleteReceipt is the only method
' that opens an explicit database transaction, so that its department counter changes and its row
' removals commit together.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports SoldaZa.Data
Imports MoreLinq
Imports DocuProCommon.Enums.ExcludeFromCodeCoverageReasons
Imports System.Collections.Generic


Namespace DAL
    Partial Public Class ReceiptDal

#Region " Data Members "
#End Region

        <ExcludeFromCodeCoverage(Contained_SP_Calls)>
        Public Sub DeleteReceiptAdjustmentType(receiptAdjustmentTypeID As Integer)
            Using dbContext As New DocuProDataContext(_connectionString)
                Dim adjustmentType As ReceiptAdjustmentTypeEntity = (From adjustmentTypeEntity In dbContext.ReceiptAdjustmentTypeEntities
                                                                     Where adjustmentTypeEntity.ReceiptAdjustmentTypeID = receiptAdjustmentTypeID
                                                                     Select adjustmentTypeEntity).SingleOrDefault()

                ' An unknown ID does nothing, while SingleOrDefault throws if more than one row
                ' has the ID.
                If adjustmentType IsNot Nothing Then
                    dbContext.ReceiptAdjustmentTypeEntities.Remove(adjustmentType)
                    dbContext.SaveChanges()
                End If
            End Using
        End Sub

        Public Function DoesFeeStructureRequirePagesInput(feeStructureId As Integer) As Boolean
            Using ctx As New DocuProDataContext(_connectionString)
                ' Only the flag column is selected, so the whole fee structure is not loaded.
                Dim requirePagesInput = (From fse In ctx.FeeStructureEntities
                                         Where fse.FeeStructureID = feeStructureId
                                         Select pagesInput = fse.RequirePagesInput).SingleOrDefault()

                ' When no fee structure matches, SingleOrDefault gives the default value, which
                ' the Boolean result reports as False.
                Return requirePagesInput
            End Using
        End Function

        <ExcludeFromCodeCoverage(Contained_Query_Calls)>
        Public Function DoesPoaHaveReceipt(ByVal poaId As Integer) As Boolean
            Using ctx As New DocuProDataContext(_connectionString)
                ' Counts only transactions that point at this POA but belong to an item of a
                ' different receipt. The POA's own self-referencing transactions, the ones
                ' DeleteExistingPoaTransactions removes, therefore do not count.
                Dim transactionJoin = From transactions In ctx.TransactionEntities
                                      Join receiptItems In ctx.ReceiptItemEntities
                                          On transactions.ReceiptItemId Equals receiptItems.ReceiptItemId
                                      Where receiptItems.ReceiptId <> poaId And transactions.POAReceiptId = poaId

                ' Any is run by the database as an existence check, so no transaction rows are
                ' loaded.
                Dim result = transactionJoin.Any()
                Return result
            End Using

        End Function

        <ExcludeFromCodeCoverage(Contained_SP_Calls)>
        Public Sub DeleteExistingPoaTransactions(ByVal poaId As Integer)
            Using ctx As New DocuProDataContext(_connectionString)
                ' Selects only the transactions the POA receipt records against itself, which is
                ' the set DoesPoaHaveReceipt leaves out.
                Dim transactionEntities = From transactions In ctx.TransactionEntities
                                          Where transactions.ReceiptId = poaId And transactions.POAReceiptId = poaId

                ' ToList loads the rows before any are removed, so the query is not enumerated
                ' while the set changes. All removals go out in the single SaveChanges that
                ' follows.
                For Each transaction In transactionEntities.ToList()
                    ctx.TransactionEntities.Remove(transaction)
                Next

                ctx.SaveChanges()
            End Using
        End Sub

        <ExcludeFromCodeCoverage(Contained_SP_Calls)>
        Public Sub DeleteReceipt(receiptId As Integer, reverseAutoNumber As Boolean)
            Using ctx As New DocuProDataContext(_connectionString)
              ' If anything throws before Commit, disposing the transaction rolls back both the
              ' department counter changes and the deletions.
              Using dbTransaction = ctx.Database.BeginTransaction()
                Dim receipt = (From receiptEntity In ctx.ReceiptEntities
                               Where receiptEntity.ReceiptId = receiptId).FirstOrDefault()
                Dim receiptItemEntities = (From receiptItemEntity In ctx.ReceiptItemEntities
                                           Where receiptItemEntity.ReceiptId = receiptId).ToList()
                Dim transactionEntities = (From transactionEntity In ctx.TransactionEntities
                                           Where transactionEntity.ReceiptId = receiptId).ToList()

                Dim documentEntities = (From documentEntity In ctx.DocumentEntities
                                        Where documentEntity.ReceiptId = receiptId).ToList()

                If reverseAutoNumber Then
                    For Each document In documentEntities
                        ' Every document on the receipt needs a department ID that matches an
                        ' existing department.
                        Dim departmentId = document.DepartmentId.Value
                        Dim department = (From departmentEntity In ctx.DepartmentEntities
                                          Where departmentEntity.DepartmentId = departmentId).FirstOrDefault()

                        If department.UseAutoNumber.GetValueOrDefault() Then
                            ' Each document steps its department's counter back by one. For
                            ' example, two auto-numbered documents in a department at 50 leave it
                            ' at 48.
                            department.NextAvailableNumber = department.NextAvailableNumber - 1
                        End If

                        ' Each decrement is saved on its own, but is committed only together with
                        ' the receipt rows removed below.
                        ctx.SaveChanges()
                    Next
                End If

                ' These removals are only staged here. The next SaveChanges sends them, and Commit
                ' then makes them durable along with the counter changes.
                ctx.ReceiptItemEntities.RemoveRange(receiptItemEntities)
                ctx.TransactionEntities.RemoveRange(transactionEntities)
                ctx.ReceiptEntities.Remove(receipt)
                ctx.SaveChanges()
                dbTransaction.Commit()
              End Using
            End Using
        End Sub

        <ExcludeFromCodeCoverage(Contained_Query_Calls)>
        Public Function DoesCashDrawerHaveReceiptsAssociated(cashDrawerId As Integer) As Boolean
            Using ctx As New DocuProDataContext(_connectionString)
                ' The query stays an IQueryable, so Any runs in the database and returns True as
                ' soon as one receipt references the drawer.
                Dim receiptIds As IQueryable(Of Integer) = (From receiptEntity In ctx.ReceiptEntities
                                                            Where receiptEntity.CashDrawerId = cashDrawerId
                                                            Select receiptEntity.ReceiptId)

                Dim result = receiptIds.Any()
                Return result
            End Using
        End Function

    End Class
End Namespace
