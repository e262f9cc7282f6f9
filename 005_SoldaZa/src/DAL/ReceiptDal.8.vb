' Runs read-only queries over fee items, fee structures, receipts, transactions and payment types.
' Each method opens its own DocuProDataContext from the shared _connectionString and disposes it
' before returning, so the methods share no state and can be called in any order. Results are
' materialized with ToList or SingleOrDefault inside the Using block, so callers get in-memory
' data rather than live queries. One method extracts bracketed input codes from fee formulas, and
' the rest filter, sort and project rows into lists, ids or combo-box items.
Imports System.Text.RegularExpressions
Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Enums.ExcludeFromCodeCoverageReasons
Imports System.Data.Entity

Namespace DAL
    Partial Public Class ReceiptDal

        ''' <summary>
        ''' Collects distinct bracketed tokens from the formulas of active fee items in the given
        ''' structures, kept in first-seen order.
        ''' </summary>
        Public Function GetFeeInputCodesForFeeStructures(feeStructureIds As List(Of Int32)) As List(Of String)
            Dim result = New List(Of String)()
            Using ctx = New DocuProDataContext(_connectionString)
                ' Contains on the id list becomes a SQL IN filter, so an empty id list yields no
                ' formulas and an empty result.
                Dim formulas = (From feeItemEntity In ctx.FeeItemEntities Where feeItemEntity.Active _
                                    AndAlso feeStructureIds.Contains(feeItemEntity.FeeStructureId) Select feeItemEntity.Formula).ToList()

                For Each formula In formulas
                    ' Matches '[' followed by lowercase letters or whitespace and then ']',
                    ' brackets included in the value. For example, "[area] * 2 + [Rate]" yields
                    ' only "[area]", because uppercase letters fall outside the class and the
                    ' match is case-sensitive.
                    Dim pattern As New Regex("([[][a-z \s]+[]])")
                    For Each match As Match In pattern.Matches(formula)
                        If match.Success Then
                            ' Deduplicates across all formulas, so a token used in three formulas
                            ' is returned once, at the position where it first appeared.
                            If (Not result.Contains(match.Value)) Then
                                result.Add(match.Value)
                            End If
                        End If
                    Next
                Next
            End Using
            Return result
        End Function

        <ExcludeFromCodeCoverage(ManualTesting)>
        Public Function GetFeeItemEntitiesForFeeStructure(feeStructureId As Int32) As List(Of FeeItemEntity)
            Using ctx = New DocuProDataContext(_connectionString)
                ' Unlike the input-code query, this one returns inactive items too, ordered by
                ' name.
                Dim result = (From feeItemEntity In ctx.FeeItemEntities Where feeItemEntity.FeeStructureId = feeStructureId Order By feeItemEntity.Name Select feeItemEntity).ToList()

                Return result
            End Using
        End Function

        <ExcludeFromCodeCoverage(ManualTesting)>
        Public Function GetFeeItemIDsUsedForReceiptItem(receiptItemID As Int32) As List(Of Int32)
            Using ctx = New DocuProDataContext(_connectionString)
                ' A transaction is counted unless Void is explicitly True, so a null Void counts
                ' as not voided. Ids are not deduplicated, so a fee item used by two transactions
                ' appears twice.
                Dim result = (From transaction In ctx.TransactionEntities
                              Where transaction.ReceiptItemId = receiptItemID And
                                    transaction.FeeItemId.HasValue() And
                                    (Not transaction.Void.HasValue() OrElse Not transaction.Void.Value())
                              Select transaction.FeeItemId.Value()).ToList()

                Return result
            End Using
        End Function

        Public Function GetFeeStructuresForDropDown() As List(Of DocuProCommon.POCO.Lookups.StandardComboBoxItem)
            Using ctx = New DocuProDataContext(_connectionString)
                ' Structures whose Active flag is null are treated as inactive and left out of the
                ' list.
                Dim result = (From fse In ctx.FeeStructureEntities Where fse.Active.HasValue AndAlso fse.Active.Value Order By fse.Name).Select(Function(fse As FeeStructureEntity) New DocuProCommon.POCO.Lookups.StandardComboBoxItem() With {.DisplayText = fse.Name, .Value = fse.FeeStructureID}).ToList()

                Return result
            End Using
        End Function

        Public Function GetIdByNumber(receiptNumber As String) As Int32
            Using ctx = New DocuProDataContext(_connectionString)
                ' Returns 0 when no receipt has this number, and SingleOrDefault throws if more
                ' than one does.
                Dim result = (From re In ctx.ReceiptEntities Where re.ReceiptNumber = receiptNumber Select re.ReceiptId).SingleOrDefault()

                Return result
            End Using
        End Function

        Public Function GetMatchingFeeStructures(feeStructureNamesToFind As List(Of String)) As List(Of String)
            Using ctx = New DocuProDataContext(_connectionString)
                ' Returns only the requested names that exist, sorted by name. A requested name
                ' with no match is dropped, and a name shared by two structures appears twice.
                Dim result = (From feeStructureEntity In ctx.FeeStructureEntities Where feeStructureNamesToFind.Contains(feeStructureEntity.Name) Order By feeStructureEntity.Name Select feeStructureEntity.Name).ToList()
                Return result
            End Using
        End Function

        <ExcludeFromCodeCoverage(ManualTesting)>
        Public Function GetPaymentTypeDescription(paymentTypeId As Int32) As String
            Using ctx = New DocuProDataContext(_connectionString)
                ' Returns Nothing when no payment type has this id.
                Dim result = (From paymentTypeEntity In ctx.PaymentTypeEntities Where paymentTypeEntity.PaymentTypeID = paymentTypeId Select paymentTypeEntity.Name).SingleOrDefault()

                Return result
            End Using
        End Function

        <ExcludeFromCodeCoverage(ManualTesting)>
        Public Function GetPaymentTypes(criteria As DocuProCommon.Criteria.PaymentTypeCriteria) As List(Of DocuProCommon.POCO.PaymentType)
            Using ctx = New DocuProDataContext(_connectionString)
                ' Each nullable flag collapses to False when null, so callers never see a missing
                ' flag.
                Dim paymentTypes =
                    (From paymentTypeEntity In ctx.PaymentTypeEntities Order By paymentTypeEntity.Name Select New DocuProCommon.POCO.PaymentType() With {.ChargeDefault = paymentTypeEntity.ChargeDefault.HasValue AndAlso paymentTypeEntity.ChargeDefault.Value, .DefaultRefund = paymentTypeEntity.DefaultRefund.HasValue AndAlso paymentTypeEntity.DefaultRefund.Value, .IsRefundType = paymentTypeEntity.IsRefund.HasValue AndAlso paymentTypeEntity.IsRefund.Value, .Name = paymentTypeEntity.Name, .NegativeRevenue = paymentTypeEntity.NegativeRevenue.HasValue AndAlso paymentTypeEntity.NegativeRevenue.Value, .NonChargeDefault = paymentTypeEntity.NonChargeDefault.HasValue AndAlso paymentTypeEntity.NonChargeDefault.Value, .OnAccount = paymentTypeEntity.OnAccount.HasValue AndAlso paymentTypeEntity.OnAccount.Value, .PaymentTypeID = paymentTypeEntity.PaymentTypeID, .Reference = paymentTypeEntity.Reference, .ReferenceRequired = paymentTypeEntity.ReferenceRequired.HasValue AndAlso paymentTypeEntity.ReferenceRequired.Value})

                ' Both filters are composed onto the query before ToList, so they run in the
                ' database and can apply together.
                If criteria.OnlyIncludeFlaggedAsRefund Then
                    paymentTypes = paymentTypes.Where(Function(result) result.IsRefundType = True)
                End If

                ' When on-account types are excluded, only rows whose OnAccount flag is False or
                ' null remain.
                If criteria.IncludeOnAccountTypes = False Then
                    paymentTypes = paymentTypes.Where(Function(result) Not result.OnAccount)
                End If

                Return paymentTypes.ToList()
            End Using
        End Function

    End Class
End Namespace
