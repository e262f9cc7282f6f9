' Builds the payment lines for a receipt report from one receipt's non-voided transactions. Rows
' are grouped by payment type and reference, and each group's amounts are summed into a currency
' string. The POA flag picks one of two filters. Each call opens its own data context from the
' stored connection string and disposes it before returning the list.
Imports System.Data.Entity.SqlServer
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums
Imports SoldaZa.Data
Imports DocuProCommon.Domain
Imports DocuProCommon.DTOs
Imports DocuProCommon.Entities
Imports DocuProCommon.Extensions
Imports MoreLinq

Namespace DAL
Partial Public Class ReportsDal

    ''' <summary>
    ''' Set once by a constructor, either from application settings or from the caller.
    ''' </summary>
    Private ReadOnly _connectionString As String
    Const FIRST_BUSINESS_REGISTRATION_OWNER_SORT = 1
    <ExcludeFromCodeCoverage>
    Public Sub New()
        _connectionString = My.Settings.PrimaryConnectionString
    End Sub

    <ExcludeFromCodeCoverage>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.HotFix)>
    Public Function GetReceiptReportPayments(receiptId As Integer, isPOA As Boolean) As List(Of DocuProCommon.Reports.DesignerObjects.ReceiptDesignerReceiptPayment)
        Dim receiptPayments As List(Of DocuProCommon.Reports.DesignerObjects.ReceiptDesignerReceiptPayment)
        ' Enum names are turned into strings up front because the transaction columns hold text
        ' and are compared as plain string values.
        Dim paymentTransactionType As String = TransactionTypes.Payment.ToString
        Dim depositPaymentType As String = PaymentTypes.Deposit.ToString
        Dim debtorBalTransactionType As String = TransactionTypes.DebtorBal.ToString

        Using db = New DocuProDataContext(_connectionString)
            ' The POA path keeps only Payment transactions but allows every payment type, deposits
            ' included.
            If isPOA Then
                ' A null amount counts as 0, so it adds nothing to its group's sum.
                Dim paymentData = (
                    From te In db.TransactionEntities
                    Where te.ReceiptId = receiptId _
          And te.TransactionType = paymentTransactionType _
          And (Not te.Void.HasValue OrElse Not te.Void.Value)
                    Select Pt = te.PaymentType, PAmt = If(te.Amount.HasValue, CDec(te.Amount.Value), 0D), PRef = te.PaymentReference
                    )
                ' Rows with the same payment type and reference become one line; for example, cash
                ' rows of 10 and 5 under one reference give a single line of 15.
                Dim groupedPayments = (
                From item In paymentData
                Group item By pType = item.Pt, prNumber = item.PRef Into g = Group
                    ).ToList
                receiptPayments = (From grouping In groupedPayments
                                   Let receiptPayment = New DocuProCommon.Reports.DesignerObjects.ReceiptDesignerReceiptPayment With {
            .PaymentType = grouping.pType,
            .PaymentReferenceNumber = grouping.prNumber,
            .PaymentAmount = FormatCurrency(grouping.g.Sum(Function(item) item.PAmt))
           } Select receiptPayment).ToList
            Else
                ' The non-POA path takes every transaction type but drops the Deposit payment
                ' type.
                Dim paymentData = (
                    From te In db.TransactionEntities
                    Where te.ReceiptId = receiptId _
              And (Not te.Void.HasValue OrElse Not te.Void.Value) _
              And te.PaymentType <> depositPaymentType
                    Select Pt = te.PaymentType, PAmt = If(te.Amount.HasValue, CDec(te.Amount.Value), 0D), PRef = te.PaymentReference, TType = te.TransactionType
                    )
                ' The third key is the payment type only for DebtorBal rows and Nothing otherwise.
                ' Cash 10 and DebtorBal cash 3 under one reference therefore stay two lines.
                Dim groupedPayments = (
                From item In paymentData
                Group item By pType = item.Pt, prNumber = item.PRef, tType = If(item.TType = debtorBalTransactionType, item.Pt, Nothing) Into g = Group
                        ).ToList
                ' Only this path sorts, by payment type as text; the POA path keeps grouping
                ' order.
                receiptPayments = (From grouping In groupedPayments
                                   Let receiptPayment = New DocuProCommon.Reports.DesignerObjects.ReceiptDesignerReceiptPayment With {
                    .PaymentType = grouping.pType,
                    .PaymentReferenceNumber = grouping.prNumber,
                    .PaymentAmount = FormatCurrency(grouping.g.Sum(Function(item) item.PAmt))
                   } Select receiptPayment).OrderBy(Function(prID) prID.PaymentType).ToList
            End If
        End Using
        Return receiptPayments
    End Function

End Class
End Namespace
