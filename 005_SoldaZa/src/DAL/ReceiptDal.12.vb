Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Docupedia
Imports DocuProCommon.POCO
Imports MoreLinq
Namespace DAL
Partial Public Class ReceiptDal

#Region "Fields"
#End Region

#Region "	Methods	"

	''' <summary>
	''' Each call opens and disposes its own data context, so the check sees whatever is stored at
	''' that moment, including a value just written by UpdatePaymentType. Nothing is changed, so no
	''' save follows.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotWritten)>
	Public Function IsReferenceRequiredForPaymentType(paymentTypeId As Integer) As Boolean
		Dim referenceRequired As Boolean
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' Any yields False when the ID has no row or when ReferenceRequired is Null or False.
			' The HasValue test keeps Null rows out of the nullable comparison.
			Dim paymentType = (From paymentTypeEntity As PaymentTypeEntity In dbContext.PaymentTypeEntities
				Where paymentTypeEntity.PaymentTypeID = paymentTypeId _
				And paymentTypeEntity.ReferenceRequired.HasValue _
				And paymentTypeEntity.ReferenceRequired).Any
			' The query result is already a Boolean, so it is passed through unchanged.
			referenceRequired = paymentType
		End Using
		Return referenceRequired
	End Function

	''' <summary>
	''' Example: a type whose RevenueAccountID is 12 gives True, one with 0 or Null gives False, and
	''' an ID with no row at all gives True from the starting value.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.NotWritten)>
	Public Function IsRevenueAccountSetupForAdjustmentType(adjustmentTypeId As Integer) As Boolean
		' Starts True, so an adjustment type ID with no matching row reports a revenue account as
		' set up. Only an existing type can return False.
		Dim hasRevenueAccount = True
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' SingleOrDefault throws if two adjustment types share the ID, so the method assumes
			' the ID is unique.
			Dim adjustmentType = (From adjustmentType1 In dbContext.ReceiptAdjustmentTypeEntities
				Where adjustmentType1.ReceiptAdjustmentTypeID = adjustmentTypeId).SingleOrDefault
			If adjustmentType IsNot Nothing Then
				' A RevenueAccountID of zero or less counts as not set up, the same as Null.
				hasRevenueAccount = adjustmentType.RevenueAccountID.HasValue AndAlso adjustmentType.RevenueAccountID.Value > 0
			End If
		End Using
		Return hasRevenueAccount
	End Function

	''' <summary>
	''' Only the receipt row itself is removed here. The removal is staged in this context and
	''' written by SaveChanges.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleDelete)>
	Public Sub RemoveReceipt(receiptID As Integer)
		Using dbcontext As New Data.DocuProDataContext(_connectionString)
			' SingleOrDefault throws if more than one receipt shares the ID. An unknown ID does
			' nothing and skips the save.
			Dim r = (From re As ReceiptEntity In dbcontext.ReceiptEntities Where re.ReceiptId = receiptID Select re).SingleOrDefault
			If r IsNot Nothing Then
				dbcontext.ReceiptEntities.Remove(r)
				' Without this call the staged removal would be dropped when the context is
				' disposed at End Using.
				dbcontext.SaveChanges()
			End If
		End Using
	End Sub

#End Region

#Region "Update Methods"

	''' <summary>
	''' Every update method in this region follows the same pattern: load one row by ID, copy
	''' selected POCO properties onto it, then save. An unknown ID is ignored and nothing tells the
	''' caller that no row changed.
	''' </summary>
	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleUpdate)>
	Public Sub UpdateCashDrawer(cashDrawer As CashDrawer)
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' cashDrawer must not be Nothing, because its CashDrawerId is read when the query
			' runs. Duplicate IDs make SingleOrDefault throw.
			Dim cashDrawerEntity = (From cashDrawerEntity1 In dbContext.CashDrawerEntities Where cashDrawerEntity1.CashDrawerID = cashDrawer.CashDrawerId Select cashDrawerEntity1).SingleOrDefault
			If (cashDrawerEntity IsNot Nothing) Then
				cashDrawerEntity.Active = cashDrawer.IsActive
				cashDrawerEntity.Name = cashDrawer.Name
				cashDrawerEntity.Workstation = cashDrawer.Workstation
				' Only Active, Name and Workstation are written. Any other columns of the row keep
				' their stored values.
				dbContext.SaveChanges()
			End If
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleUpdate)>
	Public Sub UpdateFeeInput(feeInput As FeeInput)
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' The ID is the only match key. Every copied field below is overwritten with the
			' POCO's value as it stands, so the caller must send a fully filled FeeInput, not just
			' the changed fields.
			Dim feeInputEntity = (From feeInputEntity1 In dbContext.FeeInputEntities Where feeInputEntity1.FeeInputID = feeInput.FeeInputId Select feeInputEntity1).SingleOrDefault
			If feeInputEntity IsNot Nothing Then
				feeInputEntity.Code = feeInput.Code
				feeInputEntity.CustomFieldID = feeInput.CustomFieldId
				feeInputEntity.InternalType = feeInput.InternalType
				feeInputEntity.LookupGroup = feeInput.LookupGroup
				feeInputEntity.MaxLength = feeInput.MaxLength
				feeInputEntity.Name = feeInput.Name
				feeInputEntity.SortOrder = feeInput.SortOrder
				feeInputEntity.Type = feeInput.Type
				feeInputEntity.PRIAName = feeInput.PRIAName
				dbContext.SaveChanges()
			End If
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleUpdate)>
	Public Sub UpdateFeeItem(feeItem As FeeItem)
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' FeeStructureId is copied along with the other fields, so this update can move the
			' item under another fee structure.
			Dim itemEntity = (From itemEntity1 In dbContext.FeeItemEntities Where itemEntity1.FeeItemId = feeItem.FeeItemId Select itemEntity1).SingleOrDefault
			If itemEntity IsNot Nothing Then
				itemEntity.FeeStructureId = feeItem.FeeStructureId
				itemEntity.AccountID = feeItem.AccountId
				itemEntity.Name = feeItem.Name
				itemEntity.Formula = feeItem.Formula
				itemEntity.Active = feeItem.IsActive
				itemEntity.LabelCode = feeItem.LabelCode
				itemEntity.SeparateLineItem = feeItem.SeparateLineItem
				' The entity column MortgageRegReport takes the POCO's
				' IncludeInMortgageRegistrationReportTotals flag.
				itemEntity.MortgageRegReport = feeItem.IncludeInMortgageRegistrationReportTotals
				dbContext.SaveChanges()
			End If
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleUpdate)>
	Public Sub UpdateFeeStructure(feeStructure As FeeStructure)
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' Only Active, Name and RequirePagesInput change. The structure's ID and its fee items
			' are not touched.
			Dim feeStructureEntity = (From feeStructureEntity1 In dbContext.FeeStructureEntities Where feeStructureEntity1.FeeStructureID = feeStructure.FeeStructureId Select feeStructureEntity1).SingleOrDefault
			If feeStructureEntity IsNot Nothing Then
				feeStructureEntity.Active = feeStructure.IsActive
				feeStructureEntity.Name = feeStructure.Name
				feeStructureEntity.RequirePagesInput = feeStructure.RequirePagesInput
				dbContext.SaveChanges()
			End If
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleUpdate)>
	Public Sub UpdatePaymentType(paymentType As DocuProCommon.POCO.PaymentType)
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			Dim paymentTypeEntity = (From paymentTypeEntity1 In dbContext.PaymentTypeEntities Where paymentTypeEntity1.PaymentTypeID = paymentType.PaymentTypeID Select paymentTypeEntity1).SingleOrDefault
			If paymentTypeEntity IsNot Nothing Then
				' All of the payment type's flags are replaced together, so a POCO with unset
				' flags clears them in the stored row.
				paymentTypeEntity.ChargeDefault = paymentType.ChargeDefault
				paymentTypeEntity.DefaultRefund = paymentType.DefaultRefund
				' The names differ here: the entity's IsRefund is fed from the POCO's
				' IsRefundType.
				paymentTypeEntity.IsRefund = paymentType.IsRefundType
				paymentTypeEntity.Name = paymentType.Name
				paymentTypeEntity.NegativeRevenue = paymentType.NegativeRevenue
				paymentTypeEntity.NonChargeDefault = paymentType.NonChargeDefault
				paymentTypeEntity.OnAccount = paymentType.OnAccount
				paymentTypeEntity.Reference = paymentType.Reference
				' This is the nullable value that IsReferenceRequiredForPaymentType reads. Storing
				' Null makes that check return False.
				paymentTypeEntity.ReferenceRequired = paymentType.ReferenceRequired
				dbContext.SaveChanges()
			End If
		End Using
	End Sub

	<ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleUpdate)>
	Public Sub UpdateReceiptAdjustment(adjustment As DocuProCommon.POCO.AdjustmentReceipt)
		Using dbContext As New Data.DocuProDataContext(_connectionString)
			' The row is looked up in ReceiptEntities by the adjustment's ReceiptId, the same
			' table RemoveReceipt deletes from. An ID that matches no receipt skips the save.
			Dim receiptEntity = (From receiptEntity1 In dbContext.ReceiptEntities Where receiptEntity1.ReceiptId = adjustment.ReceiptId Select receiptEntity1).SingleOrDefault
			If receiptEntity IsNot Nothing Then
				' Only the cash drawer, memo and user are changed. The memo comes from the POCO's
				' ReceiptMemo, and the receipt's other columns keep their stored values.
				receiptEntity.CashDrawerId = adjustment.CashDrawerId
				receiptEntity.Memo = adjustment.ReceiptMemo
				receiptEntity.UserId = adjustment.UserId
				dbContext.SaveChanges()
			End If
		End Using
	End Sub

#End Region

End Class
End Namespace
