' Loads receipt data from the database in two ways: it lists the receipt report definitions as
' combo box items, and it loads one adjustment receipt by id. Each method opens its own data
' context from _connectionString, projects the query rows into plain objects and disposes the
' context before returning. Transaction and payment type names are turned into ids by
' GetAdjustmentTypeIdByName and GetPaymentTypeIdByName.
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports SoldaZa.Data
Imports System.Linq.Expressions
Imports DocuProCommon.Entities
Imports DocuProCommon.Core.Extensions
Imports DocuProCommon.Enums
Imports MoreLinq
Imports System.Data.Entity

Namespace DAL

  Partial Public Class ReceiptDal

    ''' <summary>
    ''' Each receipt-type report definition becomes a Crystal Reports item with an empty path; if
    ''' none exist, the list is empty.
    ''' </summary>
    Public Function GetActiveReportsCustomReceipts() As List(Of ReceiptReportComboBoxItem)
      Using ctx = New DocuProDataContext(_connectionString)
        Dim reports = (From rde In ctx.ReportDefinitionEntities Where rde.ReportType = ReportTypes.Receipt
                       Select New ReceiptReportComboBoxItem() With {.ReportFormat = ReportFormats.CrystalReports,
                                                                    .ReportDefinitionID = rde.ReportDefinitionId,
                                                                    .ReportName = rde.Name, .ReportPath = String.Empty}).
          ToList
        Return reports
      End Using
    End Function

    <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.POCO)>
    Public Function GetAdjustmentReceipt(receiptId As Long) As AdjustmentReceipt

      Using ctx = New DocuProDataContext(_connectionString)
        ' The join yields one row per transaction on the receipt. DistinctBy keeps the first row,
        ' so SingleOrDefault sees at most one, and a null Void reads as not voided.
        Dim receipt = (From receiptEntity In ctx.ReceiptEntities Join transactionEntity In ctx.TransactionEntities On _
                         receiptEntity.ReceiptId Equals transactionEntity.ReceiptId
                       Where receiptEntity.ReceiptId = receiptId
                       Select AdjustmentType = transactionEntity.TransactionType, transactionEntity.Amount,
              receiptEntity.CashDrawerId, IsVoided = receiptEntity.Void.HasValue AndAlso receiptEntity.Void, transactionEntity.PaymentType, ReceiptDate = receiptEntity.ReceiptDateTime, ReceiptIdValue = receiptEntity.ReceiptId,
              ReceiptMemo = receiptEntity.Memo, receiptEntity.ReceiptNumber, ReferenceNumber = transactionEntity.PaymentReference, receiptEntity.UserId).DistinctBy(Function(item) item.ReceiptIdValue).SingleOrDefault
        ' Returns Nothing when no receipt matches; otherwise the nullable amount, drawer and void
        ' values are unwrapped with Value.
        Return If(receipt Is Nothing, Nothing, New AdjustmentReceipt() With {.AdjustmentTypeId = GetAdjustmentTypeIdByName(receipt.AdjustmentType), .Amount = receipt.Amount.Value, .CashDrawerId = receipt.CashDrawerId.Value, .IsVoided = receipt.IsVoided.Value, .PaymentTypeId = GetPaymentTypeIdByName(receipt.PaymentType), .ReceiptDate = receipt.ReceiptDate, .ReceiptId = receipt.ReceiptIdValue, .ReceiptMemo = receipt.ReceiptMemo, .ReceiptNumber = receipt.ReceiptNumber, .ReferenceNumber = receipt.ReferenceNumber, .UserId = receipt.UserId})
      End Using
    End Function
  End Class
End Namespace
