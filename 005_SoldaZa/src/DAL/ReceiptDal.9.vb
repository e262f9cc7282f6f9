' Runs receipt-related database queries: payment types for selection or lookup by name, a
' document's receipt item charge total, and the fee transactions on a receipt that show as their
' own line items. Each method opens its own DocuProDataContext from _connectionString and disposes
' it before returning. The methods share no state beyond that connection string. Each query is
' composed as deferred LINQ and only runs when it is materialized.
Imports System.Transactions
Imports DocuPro.Common.Helpers
Imports DocuPro.Security.Permission
Imports DocuProCommon
Imports DocuProCommon.Criteria
Imports DocuProCommon.Criteria.Pricing.ReceiptCriteria
Imports DocuProCommon.Criteria.Review
Imports DocuProCommon.Criteria.Transaction
Imports DocuProCommon.Entities
Imports DocuProCommon.POCO
Imports DocuProCommon.POCO.Lookups
Imports DocuProCommon.DTO.Pricing
Imports DocuProCommon.POCO.Pricing.Receipts
Imports SoldaZa.Data
Imports DocuProCommon.POCO.Common
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums

Namespace DAL
Partial Public Class ReceiptDal

#Region "Adjustments"

    ''' <summary>
    ''' Get the payment types available for selection, ordered by name
    ''' </summary>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoLogic)>
    Public Function GetPaymentTypesForSelection(criteria As PaymentTypeCriteria) As List(Of StandardComboBoxItem)
        Using context = New DocuProDataContext(_connectionString)

            ' A null OnAccount or IsRefund flag is treated as False, so the filters below compare
            ' against plain booleans.
            Dim data = From paymentTypeEntity In context.PaymentTypeEntities Order By paymentTypeEntity.Name
                       Select New With {.DisplayText = paymentTypeEntity.Name, .OnAccount = paymentTypeEntity.OnAccount.HasValue AndAlso paymentTypeEntity.OnAccount.Value, .Refund = paymentTypeEntity.IsRefund.HasValue AndAlso paymentTypeEntity.IsRefund.Value, .Value = paymentTypeEntity.PaymentTypeID}

            ' Filters stack on the deferred query, so a refund-only request that excludes
            ' on-account types keeps only refund types that are not on account.
            If criteria.OnlyIncludeFlaggedAsRefund Then data = data.Where(Function(result) result.Refund = True)

            If Not criteria.IncludeOnAccountTypes Then
                data = data.Where(Function(result) result.OnAccount = False)
            End If

            ' Filtering has to happen before this projection, because StandardComboBoxItem carries
            ' only the display text and id, not the flags.
            Return (From result In data Select New StandardComboBoxItem With {.DisplayText = result.DisplayText, .Value = result.Value}).ToList()
        End Using

    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoLogic)>
    Public Function GetPaymentTypeIdByName(paymentType As String) As Integer?
        Using context = New DocuProDataContext(_connectionString)

            ' Casting to Integer? makes SingleOrDefault return Nothing rather than 0 when no
            ' payment type has this name. More than one match throws.
            Dim adjustmentTypeId = (From adjustmentTypeEntity In context.PaymentTypeEntities Where adjustmentTypeEntity.Name = paymentType Select CType(adjustmentTypeEntity.PaymentTypeID, Integer?)).SingleOrDefault()
            Return adjustmentTypeId
        End Using

    End Function

#End Region


    Public Function GetReceiptItemFees(documentId As Integer) As Decimal
        Using context = New DocuProDataContext(_connectionString)
            ' Requires exactly one receipt item for the document with a non-null ChargeTotal.
            ' SingleOrDefault throws on several matches, and .Value throws when the result is
            ' Nothing.
            Return (From receiptItemEntity In context.ReceiptItemEntities Where receiptItemEntity.DocumentId = documentId Select receiptItemEntity.ChargeTotal).SingleOrDefault().Value
        End Using
    End Function

    ''' <summary>
    ''' Retrieves a list of fee items that should be viewed as receipt line items.
    ''' </summary>
    ''' <param name="receiptId">The unique identifier of the receipt.</param>
    ''' <returns>A list of fee items as receipt items.</returns>
    ''' <remarks>This method retrieves a list of fee items to be viewed as receipt line items.</remarks>
    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NoLogic)>
    Public Function GetFeeItemsToBeViewedAsReceiptLineItems(receiptId As Integer) As List(Of FeeItemAsReceiptItem)
        Using context = New DocuProDataContext(_connectionString)

            ' Keeps receipt transactions that are not void (a null Void counts as not void) and
            ' have a nonzero amount, joined to fee items flagged SeparateLineItem. Fees is the
            ' absolute amount, so a transaction of -12.50 shows as 12.50.
            Dim data = From tr In context.TransactionEntities Join feeItem In (From feeItemEntities In context.FeeItemEntities Where feeItemEntities.SeparateLineItem) On tr.FeeItemId Equals feeItem.FeeItemId Where (Not tr.Void.HasValue OrElse Not tr.Void.Value) And tr.ReceiptId = receiptId And tr.Amount.HasValue AndAlso tr.Amount <> 0 Select New FeeItemAsReceiptItem With {.Fees = Math.Abs(tr.Amount.Value), .ItemName = feeItem.Name, .ReceiptItemId = tr.ReceiptItemId}

            Return data.ToList()
        End Using

    End Function


End Class
End Namespace
