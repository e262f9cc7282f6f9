' Loads or updates receipts, transactions, fee items, adjustment types, return methods and
' sources, opening a new DocuProDataContext from _connectionString in each method and disposing it
' on return. Each update finds one row by key with SingleOrDefault, sets fields on it and calls
' SaveChanges only when the row exists, so an unknown key changes nothing and raises no error.
' Queries are materialized with ToList or SingleOrDefault before the Using block ends, so no query
' runs against a disposed context.
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Extensions
Imports DocuProCommon.POCO
Imports DocuProCommon.Reports.POCO
Imports SoldaZa.Data
Imports SoldaZa.Utils

Namespace DAL
    Partial Public Class ReceiptDal

#Region "Receipt Adjustment Dialog [86096]"

#Region "Update [86135]"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
        Public Sub UpdateReceiptAdjustmentType(receiptAdjustmentType As ReceiptAdjustmentType)
            Using db = New DocuProDataContext(_connectionString)
                Dim receiptAdjustmentTypeEntity = db.ReceiptAdjustmentTypeEntities _
                        .Where(Function(adjustmentTypeEntity) adjustmentTypeEntity.ReceiptAdjustmentTypeID = receiptAdjustmentType.ReceiptAdjustmentTypeID) _
                        .SingleOrDefault()

                If receiptAdjustmentTypeEntity IsNot Nothing Then
                    ' AffectsCash and IsNegative are read through Value, so the caller must supply
                    ' both; if either is empty, an exception is raised before anything is saved.
                    receiptAdjustmentTypeEntity.AffectsCash = receiptAdjustmentType.AffectsCash.Value
                    receiptAdjustmentTypeEntity.Description = receiptAdjustmentType.Description
                    receiptAdjustmentTypeEntity.Name = receiptAdjustmentType.Name
                    receiptAdjustmentTypeEntity.PaymentTypeID = receiptAdjustmentType.PaymentTypeID
                    receiptAdjustmentTypeEntity.RevenueAccountID = receiptAdjustmentType.RevenueAccountID
                    receiptAdjustmentTypeEntity.IsNegative = receiptAdjustmentType.IsNegative.Value

                    ' One SaveChanges call writes all six copied fields together.
                    db.SaveChanges()
                End If
            End Using
        End Sub

#End Region

#End Region

#Region "Maintain Fee Item [87336]"

#Region "Update"

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
        Public Sub UpdateFeeItemActiveStatus(feeItemId As Integer, isActive As Boolean)
            Using db = New DocuProDataContext(_connectionString)
                Dim feeItemEntity = db.FeeItemEntities _
                        .Where(Function(feeItem) feeItem.FeeItemId = feeItemId) _
                        .SingleOrDefault()

                ' A missing fee item is skipped silently, leaving the caller no sign that nothing
                ' changed.
                If feeItemEntity IsNot Nothing Then
                    feeItemEntity.Active = isActive

                    db.SaveChanges()
                End If
            End Using
        End Sub

#End Region

#End Region

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
        Public Sub VoidReceipt(receiptId As Integer, voidReason As String)
            Using db = New DocuProDataContext(_connectionString)
                Dim receiptEntity = db.ReceiptEntities.Where(Function(receipt) receipt.ReceiptId = receiptId).SingleOrDefault()

                If receiptEntity IsNot Nothing Then
                    ' The reason is appended after a line break, so earlier memo text is kept:
                    ' memo "Paid" with reason "Dup" becomes "Paid", a newline, then "Dup". An
                    ' empty or Nothing memo leaves the memo starting with a line break.
                    receiptEntity.Memo = $"{receiptEntity.Memo}{Environment.NewLine}{voidReason}"
                    receiptEntity.Void = True

                    db.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseUpdate)>
        Public Sub VoidTransaction(transactionId As Integer)
            Using db = New DocuProDataContext(_connectionString)
                Dim transaction = db.TransactionEntities.Where(Function(transactionEntity) transactionEntity.TransactionId = transactionId).SingleOrDefault()

                If transaction IsNot Nothing Then
                    ' Only the Void flag is set here; unlike VoidReceipt, no reason is recorded.
                    transaction.Void = True

                    db.SaveChanges()
                End If
            End Using
        End Sub

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.DatabaseQuery)>
        Public Function GetReceiptIDFromNumber(receiptNumber As String) As Integer
            Using db = New DocuProDataContext(_connectionString)
                ' Returns 0 when no receipt has this number, and SingleOrDefault throws if more
                ' than one receipt shares it.
                Return (From re In db.ReceiptEntities
                        Where re.ReceiptNumber = receiptNumber
                        Select re.ReceiptId).SingleOrDefault()
            End Using
        End Function

        Public Function GetReturnMethods(sourceId As Integer) As List(Of ReturnMethodEntity)
            Using db = New DocuProDataContext(_connectionString)
                ' A sourceId of zero or less turns off the source filter. The inner join gives one
                ' row per source link, so Distinct merges methods linked to several sources. The
                ' result is sorted again afterwards because Distinct does not keep order. Methods
                ' with no source link are never returned.
                Return (From methods In db.ReturnMethodEntities
                        Join sourceMethods In db.SourceReturnMethodsEntities
                            On methods.ReturnMethodID Equals sourceMethods.ReturnMethodID
                        Where sourceId <= 0 Or sourceMethods.SourceID = sourceId
                        Order By methods.ReturnMethodName
                        Select methods).Distinct().OrderBy(Function(method) method.ReturnMethodName).ToList()
            End Using
        End Function

        <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.SimpleQuery)>
        Public Function GetSources() As List(Of SourceEntity)
            Using db = New DocuProDataContext(_connectionString)
                ' Returns every source row, unfiltered and in no set order.
                Dim sourceQuery = (From sources In db.SourceEntities
                                   Select sources)

                Return sourceQuery.ToList()
            End Using
        End Function

    End Class
End Namespace
