' Reads receipt data for reports and voiding, with each function opening its own short-lived data
' context from the class's connection string. Each function runs a LINQ query over transaction,
' fee item, receipt or fee input entities. It turns the result into a list before the Using block
' disposes the context, so no deferred query outlives it. A transaction counts as not voided when
' its Void flag is null or false.
Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO

Namespace DAL
Partial Public Class ReceiptDal

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccess)>
    Public Function GetReceiptReportFeeItems(receiptID As Integer) As List(Of ReceiptFeeItemBreakdown)

        Using DataContext = New Data.DocuProDataContext(_connectionString)

            ' The inner join drops any transaction without a matching fee item, and zero-amount
            ' transactions are excluded.
            Dim feeItemsPaymentsQuery = From transaction In DataContext.TransactionEntities
                Join feeItem In DataContext.FeeItemEntities On transaction.FeeItemId Equals feeItem.FeeItemId
                Where transaction.ReceiptId = receiptID _
                And (Not transaction.Void.HasValue OrElse Not transaction.Void.Value) _
                And transaction.Amount <> 0

            ' Amounts are reported as absolute values, so a transaction of -25.00 appears as 25.00
            ' in the breakdown.
            Return (From item In feeItemsPaymentsQuery
                    Select New ReceiptFeeItemBreakdown With {.Amount = Math.Abs(item.transaction.Amount.Value),
                                                             .ReceiptItemId = item.transaction.ReceiptItemId,
                                                             .FeeItemName = item.feeItem.Name}).ToList

        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccess)>
    Public Function GetReceiptTransactionsInfo(receiptId As Integer) As List(Of VoidTransactionInfo)
        Using DataContext = New Data.DocuProDataContext(_connectionString)
            Dim receiptTransactionQuery = From transaction In DataContext.TransactionEntities
                Where transaction.ReceiptId = receiptId And
                      (Not transaction.Void.HasValue OrElse Not transaction.Void.Value)
            Return (From item In receiptTransactionQuery
                    Select New VoidTransactionInfo With
                           {
                               .Amount = If(item.Amount.HasValue, item.Amount.Value, Decimal.Zero),
                               .PaymnetType = item.PaymentType,
                               .TransactionId = item.TransactionId,
                               .TransactionType = item.TransactionType
                           }
                   ).ToList()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DataAccess)>
    Public Function GetReceiptTypes() As List(Of String)
        Using DataContext = New Data.DocuProDataContext(_connectionString)
            ' Empty types are skipped, and Distinct may lose the earlier ordering, so the distinct
            ' values are sorted again before the list is built.
            Return (From receiptEntity In DataContext.ReceiptEntities
                    Where receiptEntity.Type <> String.Empty
                    Order By receiptEntity.Type Select receiptEntity.Type).Distinct().OrderBy(Function(type) type).ToList()
        End Using
    End Function

    Public Function GetUnmatchedFeeInputs(feeInputCodesToCheck As List(Of String)) As List(Of String)
        Using DataContext = New Data.DocuProDataContext(_connectionString)
            Dim allFeeInputsList As List(Of String)
            allFeeInputsList = (From feeItemEntity In DataContext.FeeInputEntities Where feeInputCodesToCheck.Contains(feeItemEntity.Code) Order By feeItemEntity.Name Select feeItemEntity.Code).ToList()
            ' Keeps each requested code that has no stored fee input, in input order with
            ' duplicates kept; checking A, B, A when only A is stored gives B.
            Return feeInputCodesToCheck.Where(Function(feeInputCode) Not allFeeInputsList.Contains(feeInputCode)).ToList()
        End Using
    End Function
End Class

End Namespace
