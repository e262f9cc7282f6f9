Imports System.Data.Entity
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data

Namespace DAL
    Partial Public Class ReceiptDal

#Region " Fields "
#End Region

#Region " Methods "

        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function GetVoidReceipt(ByVal receiptId As Integer) As VoidReceipt

            ' Each call opens and disposes its own context, so calls share no tracked entities or
            ' transaction. Two callers can both see a name as free before either one saves.
            Using dbContext = New DocuProDataContext(_connectionString)
                ' SingleOrDefault returns Nothing when no receipt has this id, and throws if more
                ' than one row matches. Only the number and type columns are read.
                Return dbContext.ReceiptEntities.
                    Where(Function(receipt) receipt.ReceiptId = receiptId).
                    Select(Function(receipt) New VoidReceipt With {.ReceiptNumber = receipt.ReceiptNumber,
                                                                    .Type = receipt.Type}).SingleOrDefault

            End Using

        End Function

        ''' <summary>
        ''' Check if the specified cash drawer name is used.
        ''' </summary>
        ''' <param name="cashDrawerNameToCheck">Cash drawer name to be checked.</param>
        ''' <param name="cashDrawerIdToExclude">Cash drawer id to be excluded from the checking.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsCashDrawerNameUsed(ByVal cashDrawerNameToCheck As String, ByVal cashDrawerIdToExclude As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                Return dbContext.CashDrawerEntities.
                        Where(Function(cashDrawerEntity) cashDrawerEntity.Name = cashDrawerNameToCheck And
                                                       cashDrawerEntity.CashDrawerID <> cashDrawerIdToExclude).Any

            End Using

        End Function

        ''' <summary>
        ''' Check if the specified Fee Input code is used.
        ''' </summary>
        ''' <param name="codeToCheck">Fee Input code to be checked.</param>
        ''' <param name="feeInputIdToExclude">Fee Input id to be excluded from the checking.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeInputCodeUsed(ByVal codeToCheck As String, ByVal feeInputIdToExclude As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                Return dbContext.FeeInputEntities.
                        Where(Function(feeInputEntity) feeInputEntity.Code = codeToCheck And
                                                       feeInputEntity.FeeInputID <> feeInputIdToExclude).Any

            End Using

        End Function

        ''' <summary>
        ''' Check if the specified Fee Input name is used.
        ''' </summary>
        ''' <param name="feeInputNameToCheck">Fee Input name to be checked.</param>
        ''' <param name="feeInputIdToExclude">Fee Input id to be excluded from the checking.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeInputNameUsed(ByVal feeInputNameToCheck As String, ByVal feeInputIdToExclude As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                Return dbContext.FeeInputEntities.
                        Where(Function(feeInputEntity) feeInputEntity.Name = feeInputNameToCheck And
                                                       feeInputEntity.FeeInputID <> feeInputIdToExclude).Any
            End Using

        End Function

        ''' <summary>
        ''' Check if the specified Fee Input is used in any Fee Structures.
        ''' </summary>
        ''' <param name="feeInputCode">Fee Input code to be checked.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeInputUsedInAnyFeeStructures(ByVal feeInputCode As String) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                ' A fee input counts as used when its code appears anywhere inside any fee item
                ' formula, as a substring. For example, code AB matches a formula that contains
                ' ABC, so this can report a code as used when only a longer code is present.
                Dim feeItemIds As IQueryable(Of Integer) = dbContext.FeeItemEntities.
                                            Where(Function(feeItemEntity) feeItemEntity.Formula.Contains(feeInputCode)).
                                            Select(Function(feeItemEntity) feeItemEntity.FeeItemId)

                ' Any runs as an existence query inside the Using block. The selected ids are
                ' never loaded, and the query must run before the context is disposed.
                Return feeItemIds.Any
            End Using

        End Function

        ''' <summary>
        ''' Check if the specified fee item name is used within the specified Fee Structure.
        ''' </summary>
        ''' <param name="feeItemNameToCheck">Fee item name to be checked.</param>
        ''' <param name="feeStructureId">Fee Structure Id</param>
        ''' <param name="feeItemIdToExclude">Fee item id to be excluded from the checking.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeItemNameUsedWithinFeeStructure(ByVal feeItemNameToCheck As String, ByVal feeStructureId As Integer, ByVal feeItemIdToExclude As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                ' Names only have to be unique within one fee structure. The same item name in
                ' another structure is not reported.
                Return dbContext.FeeItemEntities.
                        Where(Function(feeItemEntity) feeItemEntity.Name = feeItemNameToCheck _
                                                    And feeItemEntity.FeeStructureId = feeStructureId _
                                                    And feeItemEntity.FeeItemId <> feeItemIdToExclude).Any

            End Using

        End Function

        ''' <summary>
        ''' Check if the specified fee item is used in any transactions.
        ''' </summary>
        ''' <param name="feeItemId">Fee item Id to be checked.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeItemUsedInAnyTransactions(ByVal feeItemId As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                ' Any transaction row that points to this item counts, whatever the state of that
                ' transaction.
                Dim transactionId As IQueryable(Of Integer) = dbContext.TransactionEntities.
                                            Where(Function(transactionEntity) transactionEntity.FeeItemId = feeItemId).
                                            Select(Function(transactionEntity) transactionEntity.TransactionId)

                Return transactionId.Any
            End Using

        End Function

        ''' <summary>
        ''' Check if the specified Fee Structure is attached to the Department Instrument.
        ''' </summary>
        ''' <param name="feeStructureId">Fee Structure id to be checked.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeStructureAssociatedWithDepartmentInstruments(ByVal feeStructureId As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                Dim departmentIds As IQueryable(Of Integer?) = dbContext.DepartmentInstrumentEntities.
                                                            Where(Function(departmentInstrumentEntity) departmentInstrumentEntity.FeeStructureID = feeStructureId).
                                                            Select(Function(departmentInstrumentEntity) departmentInstrumentEntity.DepartmentId)
                ' A matching row counts even when its DepartmentId is Nothing, because Any tests
                ' for rows, not for non-null values.
                Return departmentIds.Any
            End Using

        End Function

        ''' <summary>
        ''' Check if the specified Fee Structure name is used.
        ''' </summary>
        ''' <param name="feeStructureNameToCheck">Fee Structure name to be checked.</param>
        ''' <param name="feeStructureIdToExclude">Fee Structure id to be excluded from the checking.</param>
        <DocuProCommon.Core.Attributes.ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.AlreadyCoveredInIntegrationTest)>
        Public Function IsFeeStructureNameUsed(ByVal feeStructureNameToCheck As String, ByVal feeStructureIdToExclude As Integer) As Boolean

            Using dbContext = New DocuProDataContext(_connectionString)
                Return dbContext.FeeStructureEntities.
                        Where(Function(feeStructureEntity) feeStructureEntity.Name = feeStructureNameToCheck And
                                                       feeStructureEntity.FeeStructureID <> feeStructureIdToExclude).Any
            End Using

        End Function

#End Region

    End Class
End Namespace
