Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports SoldaZa.Data
Imports DocuProCommon.Core.Attributes

Namespace DAL
    Partial Public Class ReceiptDal

        ''' <summary>
        ''' Connection string used for every operation. Each method opens its own DocuProDataContext
        ''' with it and disposes that context before returning, so no change tracking carries over
        ''' from one call to the next.
        ''' </summary>
        Private ReadOnly _connectionString As String
        ''' <summary>
        ''' Option lookups used only by AddReceiptAdjustment to fill the office and county details
        ''' on adjustment receipts. It is built with the same connection source as this class, so
        ''' both read one database.
        ''' </summary>
        Private ReadOnly _optionsDal As OptionsDal

        <ExcludeFromCodeCoverage>
        Public Sub New()
            ' The parameterless path takes the connection from the application's
            ' PrimaryConnectionString setting, while OptionsDal is built with its own
            ' parameterless constructor.
            _connectionString = My.Settings.PrimaryConnectionString
            _optionsDal = New OptionsDal()

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.MethodTakesConnectionStringAllowsMocking)>
        Public Sub New(ByVal connectionString As String)

            _connectionString = connectionString
            ' The same string goes to OptionsDal, so the option values read in
            ' AddReceiptAdjustment come from the database this instance writes to.
            _optionsDal = New OptionsDal(connectionString)

        End Sub

#Region "Get Methods"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.ReadsFromEntityRepository)>
        Public Function GetReceiptById(ByVal receiptId As Integer) As ReceiptEntity

            Using repo As New DocuProDataContext(_connectionString)
                ' FirstOrDefault returns Nothing when no receipt has this id. The entity comes
                ' back after its context has been disposed, so it is no longer tracked by any
                ' context.
                Return repo.ReceiptEntities.Where(Function(receipts) receipts.ReceiptId = receiptId).FirstOrDefault
            End Using

        End Function

#End Region

#Region "Update Methods"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UpdatesEntityRepository)>
        Public Sub UpdateReceipt(ByRef receipt As ReceiptEntity)

            Using repo As New DocuProDataContext(_connectionString)
                ' Attach makes the fresh context track the caller's detached receipt without
                ' querying it first. Marking it Modified then makes SaveChanges write every mapped
                ' column of that row from the object, changed or not. So a receipt whose fields
                ' were not loaded or set will overwrite stored values with those defaults.
                repo.ReceiptEntities.Attach(receipt)
                repo.Entry(receipt).State = Entity.EntityState.Modified
                repo.SaveChanges()
            End Using

        End Sub

#End Region

#Region "Add Methods"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddCashDrawer(ByVal cashDrawer As CashDrawer)

            Using repo As New DocuProDataContext(_connectionString)
                ' The caller's CashDrawer object is copied field by field into a new entity, so
                ' the caller's object itself is never tracked by the context.
                Dim cashDrawerEntity As New CashDrawerEntity()

                cashDrawerEntity.Active = cashDrawer.IsActive
                ' Unlike the other Add methods, the incoming id is copied into the entity before
                ' the insert as well as read back after it.
                cashDrawerEntity.CashDrawerID = cashDrawer.CashDrawerId
                cashDrawerEntity.Name = cashDrawer.Name
                cashDrawerEntity.Workstation = cashDrawer.Workstation

                repo.CashDrawerEntities.Add(cashDrawerEntity)
                repo.SaveChanges()

                ' After SaveChanges, the key the entity holds is copied back onto the caller's
                ' object, so the caller learns the stored id without a second query. The same
                ' read-back follows every insert in this region.
                cashDrawer.CashDrawerId = cashDrawerEntity.CashDrawerID

            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddFeeInput(ByRef feeInput As FeeInput)

            Using repo As New DocuProDataContext(_connectionString)
                Dim feeInputEntity As New FeeInputEntity()

                feeInputEntity.Code = feeInput.Code
                feeInputEntity.CustomFieldID = feeInput.CustomFieldId
                feeInputEntity.InternalType = feeInput.InternalType
                feeInputEntity.LookupGroup = feeInput.LookupGroup
                feeInputEntity.MaxLength = feeInput.MaxLength
                feeInputEntity.Name = feeInput.Name
                feeInputEntity.SortOrder = feeInput.SortOrder
                feeInputEntity.Type = feeInput.Type
                feeInputEntity.PRIAName = feeInput.PRIAName

                repo.FeeInputEntities.Add(feeInputEntity)
                repo.SaveChanges()

                ' Because feeInput is ByRef, the caller's variable could be replaced, but only its
                ' FeeInputId property is set here.
                feeInput.FeeInputId = feeInputEntity.FeeInputID
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddFeeItem(ByVal feeItem As FeeItem)

            Using repo As New DocuProDataContext(_connectionString)
                Dim feeItemEntity As New FeeItemEntity()

                feeItemEntity.FeeStructureId = feeItem.FeeStructureId
                feeItemEntity.AccountId = feeItem.AccountId
                feeItemEntity.Name = feeItem.Name
                feeItemEntity.Formula = feeItem.Formula
                feeItemEntity.Active = feeItem.IsActive
                feeItemEntity.LabelCode = feeItem.LabelCode
                feeItemEntity.SeparateLineItem = feeItem.SeparateLineItem
                ' This flag is stored under a shorter column-side name, MortgageRegReport, than
                ' the one on FeeItem.
                feeItemEntity.MortgageRegReport = feeItem.IncludeInMortgageRegistrationReportTotals


                repo.FeeItemEntities.Add(feeItemEntity)
                repo.SaveChanges()

                feeItem.FeeItemId = feeItemEntity.FeeItemId
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddFeeStructure(ByVal feeStructure As FeeStructure)

            Using repo As New DocuProDataContext(_connectionString)
                Dim feeStructureEntity As New FeeStructureEntity()

                feeStructureEntity.Active = feeStructure.IsActive
                feeStructureEntity.Name = feeStructure.Name
                feeStructureEntity.RequirePagesInput = feeStructure.RequirePagesInput

                repo.FeeStructureEntities.Add(feeStructureEntity)
                repo.SaveChanges()

                feeStructure.FeeStructureId = feeStructureEntity.FeeStructureID
            End Using

        End Sub

        ''' <summary>
        ''' Builds a receipt of type Adjustment on behalf of the office rather than a customer,
        ''' saves it, and returns its new id through adjustment.ReceiptId.
        ''' </summary>
        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddReceiptAdjustment(ByVal adjustment As AdjustmentReceipt)
            Using repo As New DocuProDataContext(_connectionString)
                Dim receiptEntity As ReceiptEntity = New ReceiptEntity()
                receiptEntity.CashDrawerId = adjustment.CashDrawerId
                ' CreateDateTime records when the row was written, in local server time.
                ' ReceiptDateTime below is the date supplied on the adjustment, so the two may
                ' differ.
                receiptEntity.CreateDateTime = DateTime.Now
                ' The customer address, email and name fields are filled from stored options
                ' rather than from the adjustment. Each of the seven lookups is a separate
                ' GetOptionValue call made before this context saves anything.
                receiptEntity.CustomerAddressLine1 = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "office_add1"})
                receiptEntity.CustomerAddressLine2 = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "office_add2"})
                receiptEntity.CustomerCity = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "office_city"})
                receiptEntity.CustomerEmail = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "office_email"})
                receiptEntity.CustomerState = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "office_state"})
                receiptEntity.CustomerZip = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "office_zip"})
                ' The customer and e-vendor ids are set to 0 rather than to a real record, and
                ' IsERecorded and Void start False.
                receiptEntity.CustomerId = 0
                receiptEntity.CustomerName = _optionsDal.GetOptionValue(New OptionCriteria With {.OptionKey = "county_name"})
                receiptEntity.EVendorId = 0
                receiptEntity.IsERecorded = False
                receiptEntity.Memo = adjustment.ReceiptMemo
                receiptEntity.ReceiptDateTime = adjustment.ReceiptDate
                receiptEntity.ReceiptNumber = adjustment.ReceiptNumber
                ' The type is stored as the enum member's name text, here "Adjustment", so
                ' renaming that member changes what new rows hold.
                receiptEntity.Type = ReceiptTypes.Adjustment.ToString()
                receiptEntity.Void = False
                receiptEntity.UserId = adjustment.UserId
                repo.ReceiptEntities.Add(receiptEntity)
                repo.SaveChanges()
                adjustment.ReceiptId = receiptEntity.ReceiptId
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddReceiptAdjustmentType(ByVal receiptAdjustmentType As ReceiptAdjustmentType)

            Using repo As New DocuProDataContext(_connectionString)
                Dim receiptAdjustmentTypeEntity As New ReceiptAdjustmentTypeEntity()

                ' AffectsCash and IsNegative are nullable on the input and read with Value. If
                ' either is Nothing, an InvalidOperationException is thrown before anything is
                ' added or saved.
                receiptAdjustmentTypeEntity.AffectsCash = receiptAdjustmentType.AffectsCash.Value
                receiptAdjustmentTypeEntity.Description = receiptAdjustmentType.Description
                receiptAdjustmentTypeEntity.Name = receiptAdjustmentType.Name
                receiptAdjustmentTypeEntity.PaymentTypeID = receiptAdjustmentType.PaymentTypeID
                receiptAdjustmentTypeEntity.RevenueAccountID = receiptAdjustmentType.RevenueAccountID
                receiptAdjustmentTypeEntity.IsNegative = receiptAdjustmentType.IsNegative.Value

                repo.ReceiptAdjustmentTypeEntities.Add(receiptAdjustmentTypeEntity)
                repo.SaveChanges()

                receiptAdjustmentType.ReceiptAdjustmentTypeID = receiptAdjustmentTypeEntity.ReceiptAdjustmentTypeID
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Function AddFeeInputEntity(ByVal feeInputEntity As FeeInputEntity) As Integer

            Using repo As New DocuProDataContext(_connectionString)
                repo.FeeInputEntities.Add(feeInputEntity)
                repo.SaveChanges()
            End Using

            ' The key is read after the Using block ends; the entity object still holds the value
            ' it had after SaveChanges even though its context is gone.
            Return feeInputEntity.FeeInputID

        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Function AddFeeStructureEntity(ByVal feeStructureEntity As FeeStructureEntity) As Integer
            Using repo As New DocuProDataContext(_connectionString)
                repo.FeeStructureEntities.Add(feeStructureEntity)
                repo.SaveChanges()
            End Using

            ' The same pattern as AddFeeStructureEntity's sibling above applies: the caller's
            ' entity is inserted as is, and its key is returned after disposal.
            Return feeStructureEntity.FeeStructureID
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddPaymentType(ByVal paymentType As PaymentType)

            Using repo As New DocuProDataContext(_connectionString)
                Dim paymentTypeEntity As New PaymentTypeEntity()

                paymentTypeEntity.ChargeDefault = paymentType.ChargeDefault
                paymentTypeEntity.DefaultRefund = paymentType.DefaultRefund
                paymentTypeEntity.IsRefund = paymentType.IsRefundType
                paymentTypeEntity.Name = paymentType.Name
                paymentTypeEntity.NegativeRevenue = paymentType.NegativeRevenue
                paymentTypeEntity.NonChargeDefault = paymentType.NonChargeDefault
                paymentTypeEntity.OnAccount = paymentType.OnAccount
                paymentTypeEntity.Reference = paymentType.Reference
                paymentTypeEntity.ReferenceRequired = paymentType.ReferenceRequired

                repo.PaymentTypeEntities.Add(paymentTypeEntity)
                repo.SaveChanges()

                ' Only PaymentTypeID is written back to the caller's object; the other fields were
                ' copied one way into the entity.
                paymentType.PaymentTypeID = paymentTypeEntity.PaymentTypeID
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.UsesEntityRepository)>
        Public Sub AddTransaction(ByVal transactionEntity As TransactionEntity)

            Using repo As New DocuProDataContext(_connectionString)
                ' Any CreatedDateStamp the caller set is overwritten with the local time just
                ' before insert. The method returns nothing, so the caller reads any new key from
                ' its own entity object.
                transactionEntity.CreatedDateStamp = DateTime.Now
                repo.TransactionEntities.Add(transactionEntity)
                repo.SaveChanges()
            End Using

        End Sub

#End Region

#Region "Delete Methods"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesFromEntityRepository)>
        Public Sub DeleteCashDrawer(ByVal cashDrawerId As Integer)

            Using repo As New DocuProDataContext(_connectionString)
                ' SingleOrDefault gives Nothing when no row matches and throws if more than one
                ' row has this id. The same holds for the other single-row deletes below.
                Dim cashDrawerToDelete = (From cashDrawerEntity In repo.CashDrawerEntities
                                          Where
                                            cashDrawerEntity.CashDrawerID = cashDrawerId Select
                                            cashDrawerEntity).SingleOrDefault()

                ' A missing drawer is not an error: nothing is removed and SaveChanges is skipped.
                ' DeleteFeeInput, DeleteFeeStructure and DeletePaymentType follow the same rule.
                If cashDrawerToDelete IsNot Nothing Then
                    repo.CashDrawerEntities.Remove(cashDrawerToDelete)
                    repo.SaveChanges()
                End If
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesFromEntityRepository)>
        Public Sub DeleteFeeInput(ByVal feeInputId As Integer)

            Using repo As New DocuProDataContext(_connectionString)
                Dim feeInputToDelete = (From feeInputEntity In repo.FeeInputEntities
                                        Where
                                            feeInputEntity.FeeInputID = feeInputId Select
                                            feeInputEntity).SingleOrDefault()

                If feeInputToDelete IsNot Nothing Then
                    repo.FeeInputEntities.Remove(feeInputToDelete)
                    repo.SaveChanges()
                End If
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesFromEntityRepository)>
        Public Sub DeleteFeeItem(ByVal feeItemId As Integer)

            Using repo As New DocuProDataContext(_connectionString)
                ' Only an inactive fee item is found here. If the id belongs to an active item,
                ' the query yields Nothing and the call silently deletes nothing, so callers must
                ' deactivate an item before deleting it.
                Dim feeItemToDelete = (From feeItemEntity In repo.FeeItemEntities
                                       Where feeItemEntity.FeeItemId = feeItemId AndAlso feeItemEntity.Active = False Select
                                           feeItemEntity).SingleOrDefault()

                If feeItemToDelete IsNot Nothing Then
                    repo.FeeItemEntities.Remove(feeItemToDelete)
                    repo.SaveChanges()
                End If
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesFromEntityRepository)>
        Public Sub DeleteFeeItemsForFeeStructure(ByVal feeStructureId As Integer)

            'DELETE from FeeItem where FeeStructureID = @id AND Active = 0
            Using repo As New DocuProDataContext(_connectionString)
                ' ToList loads every matching row into this context, because RemoveRange needs
                ' tracked entities. Rows are then deleted one by one on SaveChanges rather than by
                ' a single set-based statement.
                Dim feeItemEntities = (From feeItemEntity In repo.FeeItemEntities
                                       Where feeItemEntity.FeeStructureId = feeStructureId AndAlso feeItemEntity.Active = False Select
                                           feeItemEntity).ToList()

                ' When no inactive items match, the list is empty and SaveChanges has nothing to
                ' write. Active items in the structure are always left in place.
                repo.FeeItemEntities.RemoveRange(feeItemEntities)
                repo.SaveChanges()
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesFromEntityRepository)>
        Public Sub DeleteFeeStructure(ByVal feeStructureId As Integer)

            Using repo As New DocuProDataContext(_connectionString)
                ' Only the structure row is removed here; its fee items are not touched.
                ' DeleteFeeItemsForFeeStructure is the method that clears its inactive items.
                Dim feeStructureToDelete = (From feeStructureEntity In repo.FeeStructureEntities
                                            Where
                                              feeStructureEntity.FeeStructureID = feeStructureId Select
                                              feeStructureEntity).SingleOrDefault()

                If feeStructureToDelete IsNot Nothing Then
                    repo.FeeStructureEntities.Remove(feeStructureToDelete)
                    repo.SaveChanges()
                End If
            End Using

        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DeletesFromEntityRepository)>
        Public Sub DeletePaymentType(ByVal paymentTypeId As Integer)

            Using repo As New DocuProDataContext(_connectionString)
                ' Payment types are removed by id alone, with no check of the IsRefund or default
                ' flags copied in AddPaymentType.
                Dim paymentTypeToDelete = (From paymentTypeEntity In repo.PaymentTypeEntities
                                           Where
                                             paymentTypeEntity.PaymentTypeID = paymentTypeId Select
                                             paymentTypeEntity).SingleOrDefault()

                If paymentTypeToDelete IsNot Nothing Then
                    repo.PaymentTypeEntities.Remove(paymentTypeToDelete)
                    repo.SaveChanges()
                End If
            End Using

        End Sub

#End Region

    End Class
End Namespace
