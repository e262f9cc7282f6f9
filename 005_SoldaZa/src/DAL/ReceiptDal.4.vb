' Builds a report of revenue accounts whose only non-void activity in the filtered set comes from
' adjustment receipts, with each account's net adjusted amount. A database query joins non-void
' transactions to non-void receipts and to accounts. Optional criteria then narrow it before it is
' materialized, sorted by account ID. A single pass over that sorted list treats each run of equal
' account IDs as one group, summing amounts and noting whether any receipt is not an adjustment.
' Groups with only adjustments and a non-zero total are kept, and the result is mapped to report
' items ordered by account number.
Imports System.Linq.Expressions
Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports MoreLinq
Imports DocuProCommon.Reports.POCO
Imports DocuProCommon.POCO
Imports DocuProCommon.Core.Attributes

Namespace DAL
Partial Public Class ReceiptDal

''' <summary>
''' RevenueAccountFilters and RevenueAccountsToExclude on the criteria must not be Nothing, since
''' both are tested with Any; an empty collection means that filter is not applied.
''' </summary>
<ExcludeFromCodeCoverage(DocuProCommon.Enums.ExcludeFromCodeCoverageReasons.DataAccess)>
    Public Function GetAccountsWithAdjustmentsOnlySummary(criteria As DocuProCommon.Criteria.TransactionCriteria) As List(Of RevenueAccountAdjustmentReportItem)
        Dim accountTransactionSummaryItems As List(Of AccountTransactionSummaryItem)
        Dim receiptTypeAdjustments As String    'TransactionSummaryItem.ReceiptType value to compare to
        ' Holds the previous row while scanning; the loop treats an AccountID of 0 as meaning no
        ' group has started yet.
        Dim tempAccountTransactionSummaryItem As AccountTransactionSummaryItem
        ' Per-group state, reset whenever the account ID changes.
        Dim containsNonAdjustmentReceipts As Boolean
        Dim tempTotal As Decimal

        ' The enum member's name as text; each row's receipt type is compared to it ignoring case,
        ' so both "adjustment" and "Adjustment" count as adjustments.
        receiptTypeAdjustments = CType(DocuProCommon.Enums.ReceiptTypes.Adjustment, DocuProCommon.Enums.ReceiptTypes).ToString()
        Using context As New DocuProDataContext(_connectionString)
            ' Void is nullable, so Nothing counts as not voided; a row survives only if both its
            ' transaction and its receipt are unvoided. The query stays deferred, so the filters
            ' below are composed into it and nothing runs until ToList.
            Dim items = (From transactionEntity In (From item In context.TransactionEntities
                                                    Where Not item.Void.HasValue OrElse Not item.Void.Value)
                         Join receiptEntity In (From item In context.ReceiptEntities
                                                Where Not item.Void.HasValue OrElse Not item.Void.Value)
                         On transactionEntity.ReceiptId Equals receiptEntity.ReceiptId
                         Join accountEntity In context.AccountEntities
                         On transactionEntity.AccountId Equals accountEntity.AccountId
                         Select New With {
                             Key .AccountID = transactionEntity.AccountId,
                             Key .AccountName = accountEntity.Name,
                             Key .AccountNumber = accountEntity.AccountNumber,
                             Key .AffectsCash = transactionEntity.AffectsCash,
                             Key .Amount = transactionEntity.Amount,
                             Key .CashDrawerId = receiptEntity.CashDrawerId,
                             Key .ReceiptDateTime = receiptEntity.ReceiptDateTime,
                             Key .ReceiptNumber = receiptEntity.ReceiptNumber,
                             Key .ReceiptID = receiptEntity.ReceiptId,
                             Key .ReceiptType = receiptEntity.Type,
                             Key .SortOrder = (If(accountEntity.SortOrder.HasValue, accountEntity.SortOrder.Value, 0)),
                             Key .TransactionType = transactionEntity.TransactionType,
                             Key .UserId = receiptEntity.UserId})

            'Is filter for AffectsCash provided?
            If criteria.AffectsCashFilter.HasValue Then
                items = From item In items Where item.AffectsCash = criteria.AffectsCashFilter.Value
            End If

            'Is filter for Receipt Date range provided?
            If criteria.BeginDate.HasValue AndAlso criteria.EndDate.HasValue Then
                ' Applied only when both bounds are given; both ends are inclusive and receipts
                ' with no date are dropped. A lone begin or end date is ignored.
                items = From result In items Where result.ReceiptDateTime.HasValue AndAlso result.ReceiptDateTime.Value >= criteria.BeginDate.Value AndAlso
                        result.ReceiptDateTime.Value <= criteria.EndDate.Value
            End If

            'Is filter for CashDrawer provided?
            If criteria.CashDrawerFilter.HasValue Then
                items = From result In items Where result.CashDrawerId.HasValue AndAlso
                    result.CashDrawerId.Value = criteria.CashDrawerFilter.Value
            End If

            'Is filter for Receipt Number Range provided?
            If Not String.IsNullOrWhiteSpace(criteria.ReceiptNumberRangeBegin) AndAlso Not String.IsNullOrWhiteSpace(criteria.ReceiptNumberRangeEnd) Then
                ' Receipt numbers are compared as text rather than as numbers, so the range
                ' follows textual order; as with dates, one bound alone is ignored.
                items = From result In items Where result.ReceiptNumber >= criteria.ReceiptNumberRangeBegin AndAlso
                        result.ReceiptNumber <= criteria.ReceiptNumberRangeEnd
            End If

            If criteria.RevenueAccountFilters.Any() Then
                items = From item In items Where criteria.RevenueAccountFilters.Contains(item.AccountID)
            End If

            If criteria.RevenueAccountsToExclude.Any() Then
                ' This runs after the inclusion list, so an ID present in both lists is removed.
                items = From item In items Where Not criteria.RevenueAccountsToExclude.Contains(item.AccountID)
            End If

            If criteria.UserIdFilter.HasValue Then
                ' Whenever this filter is set, rows with no user are dropped.
                items = From result In items Where result.UserId.HasValue AndAlso result.UserId = criteria.UserIdFilter.Value
            End If

            Dim accountTransactionSummarys = From result In items Select New AccountTransactionSummaryItem With {
                    .AccountID = result.AccountID,
                    .AccountName = result.AccountName,
                    .AccountNumber = result.AccountNumber,
                    .Amount = result.Amount,
                    .ReceiptID = result.ReceiptID,
                    .ReceiptType = result.ReceiptType,
                    .SortOrder = result.SortOrder}

            ' The grouping loop below only sees a group end when the ID changes, so it depends on
            ' this sort. Unsorted input would split one account into several groups.
            accountTransactionSummaryItems = accountTransactionSummarys.OrderBy(Function(item) item.AccountID).ToList()

            Dim distinctAccountTransactionSummaryItems As New List(Of AccountTransactionSummaryItem)

            tempAccountTransactionSummaryItem = New AccountTransactionSummaryItem
            For Each currentItem In accountTransactionSummaryItems
                ' A group closes on the first row of the next account. For example, take the rows
                ' account 5 (Adjustment 4), account 5 (Sale 2), account 8 (Adjustment 6). At the
                ' account 8 row, group 5 closes having seen a non-adjustment, so it is skipped.
                ' Account 8 is then judged after the loop and kept with 6.
                If currentItem.AccountID <> tempAccountTransactionSummaryItem.AccountID AndAlso
                    tempAccountTransactionSummaryItem.AccountID <> 0 Then
                    'Add tempAccountTransactionSummaryItem to distinctAccountTransactionSummaryItems if any none adjustments were not found
                    If containsNonAdjustmentReceipts = False AndAlso tempTotal <> Decimal.Zero Then
                        ' The item kept is the account's last row, and its Amount is overwritten
                        ' with the group total. For example, adjustments of 10 and -3 give 7. If
                        ' the same account also had a receipt of another type, or its total were zero,
                        ' it would be dropped instead.
                        tempAccountTransactionSummaryItem.Amount = tempTotal
                        distinctAccountTransactionSummaryItems.Add(tempAccountTransactionSummaryItem)
                    End If

                    'reset variables
                    containsNonAdjustmentReceipts = False
                    tempTotal = 0
                End If

                'Check for non adjusment
                If Not currentItem.ReceiptType.Equals(receiptTypeAdjustments, StringComparison.OrdinalIgnoreCase) Then
                    ' A single non-adjustment row is enough to exclude the whole account, whatever
                    ' its other rows are.
                    containsNonAdjustmentReceipts = True
                End If

                'Add up amounts
                tempTotal += currentItem.Amount


                'Set item for next iteration, or to be used immediately if its last item
                tempAccountTransactionSummaryItem = currentItem
            Next

            'Add last account summary item
            If containsNonAdjustmentReceipts = False AndAlso
                Not distinctAccountTransactionSummaryItems.Contains(tempAccountTransactionSummaryItem) AndAlso
                tempAccountTransactionSummaryItem.AccountID <> 0 AndAlso
                tempTotal <> Decimal.Zero Then

                ' The last group is handled after the loop, by the same rules.
                tempAccountTransactionSummaryItem.Amount = tempTotal
                distinctAccountTransactionSummaryItems.Add(tempAccountTransactionSummaryItem)
            End If

            ' The output is re-sorted by AccountNumber, so its order can differ from the AccountID
            ' order used for grouping. Only the ID, name, number and the group total are carried
            ' over.
            Return (From item In distinctAccountTransactionSummaryItems Select New RevenueAccountAdjustmentReportItem With {
                    .AccountId = item.AccountID,
                    .AccountName = item.AccountName,
                    .AccountNumber = item.AccountNumber,
                    .Amount = item.Amount}).OrderBy(Function(item) item.AccountNumber).ToList()
        End Using
    End Function
End Class
End Namespace
