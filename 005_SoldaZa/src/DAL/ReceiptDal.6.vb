' Reads receipt adjustment types, receipt transaction totals and cash drawers from the database.
' Each method opens its own DocuProDataContext from _connectionString and disposes it before
' returning, so calls share no context state and can run in any order. Queries are LINQ to
' Entities and are translated to SQL, so each result is materialized before its Using block ends.
Imports System.Data.Entity
Imports DocuProCommon.Criteria
Imports DocuProCommon.Entities
Imports SoldaZa.Data
Imports DocuProCommon.Enums
Imports DocuProCommon.POCO
Imports DocuProCommon.Core.Attributes
Imports EntityFramework.Extensions
Imports MoreLinq

Namespace DAL
Partial Public Class ReceiptDal

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntity)>
    Public Function GetAdjustmentTypeIdByName(adjustmentType As String) As Integer?
        Using docuProContext = New DocuProDataContext(_connectionString)
            ' SingleOrDefault gives Nothing when no type has this name and throws if several
            ' match. The cast to Integer? lets "not found" come back as Nothing rather than 0.
            Return (From adjustmentTypeEntity In docuProContext.ReceiptAdjustmentTypeEntities Where adjustmentTypeEntity.Name = adjustmentType Select CType(adjustmentTypeEntity.ReceiptAdjustmentTypeID, Integer?)).SingleOrDefault()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntity)>
    Public Function GetAdjustmentTypeEntity(adjustmentTypeId As Integer) As ReceiptAdjustmentTypeEntity
        Using docuProContext = New DocuProDataContext(_connectionString)
            ' Returns Nothing when no row has this id.
            Return (From adjustmentTypeEntity In docuProContext.ReceiptAdjustmentTypeEntities Where adjustmentTypeEntity.ReceiptAdjustmentTypeID = adjustmentTypeId Select adjustmentTypeEntity).SingleOrDefault()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntity)>
    Public Function GetChangeAmount(receiptId As Integer) As Decimal
        ' The enum's ToString yields its member name, which is matched against the stored
        ' TransactionType text.
        Dim transactionType = TransactionTypes.TRANSACTION_CHANGE.ToString
        Using docuproContext As New DocuProDataContext(_connectionString)
            ' A null or False Void counts as not voided. SUM over no rows yields Nothing, which
            ' GetValueOrDefault turns into 0. Example: change rows of 5, 3 and a voided 2 give 8.
            Return (From te In docuproContext.TransactionEntities Where te.ReceiptId = receiptId And (Not te.Void.HasValue OrElse Not te.Void.Value) And te.TransactionType = transactionType Select te.Amount).Sum(Function(item) item).GetValueOrDefault()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntity)>
    Public Function GetPaidAmount(receiptId As Integer) As Decimal
        Using docuproContext = New DocuProDataContext(_connectionString)
            ' Only positive, non-voided amounts count. Example: rows of 20, -5 and 10 give 30.
            Return (From te In docuproContext.TransactionEntities Where te.ReceiptId = receiptId And (Not te.Void.HasValue OrElse Not te.Void.Value) And te.Amount > 0 Select te.Amount).Sum(Function(item) item).GetValueOrDefault()
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.LinqToEntity)>
    Public Function GetCashDrawers(criteria As CashDrawerCriteria) As List(Of CashDrawer)
        Using docuProContext = New DocuProDataContext(_connectionString)
            ' A null Active maps to IsActive False, so such drawers are dropped unless inactive
            ' drawers are included.
            Dim results = (From cashDrawerEntity In docuProContext.CashDrawerEntities Order By cashDrawerEntity.Name Select New CashDrawer With {
                                                                                                                        .CashDrawerId = cashDrawerEntity.CashDrawerID,
                                                                                                                        .IsActive = cashDrawerEntity.Active.HasValue AndAlso cashDrawerEntity.Active.Value,
                                                                                                                        .Name = cashDrawerEntity.Name,
                                                                                                                        .Workstation = cashDrawerEntity.Workstation
                                                                                                                        })
            ' Filters are composed onto the query before ToList, so they run in SQL and keep the
            ' name ordering.
            If Not criteria.IncludeInactive Then
                results = results.Where(Function(result) result.IsActive)
            End If
            If Not String.IsNullOrWhiteSpace(criteria.WorkstationFilter) Then
                ' Matches the workstation exactly. A blank or whitespace filter applies no
                ' workstation restriction.
                results = results.Where(Function(result) result.Workstation = criteria.WorkstationFilter)
            End If
            ' ToList runs the query while the context is still open; deferring it past End Using
            ' would use a disposed context.
            Return results.ToList()
        End Using
    End Function
End Class
End Namespace
