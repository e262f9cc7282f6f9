' Reads receipt totals and fee-and-reception report data, opening a new DocuProDataContext from
' the class's connection string on each call. The receipt method sums non-void transaction amounts
' into fees, received and change. The report runs in two steps. One method returns the sorted
' distinct document ids that match the criteria; the other loads intermediate items for a list of
' ids such as that one and orders them by the chosen sort. A private helper splits a
' semicolon-separated parcel string into a main string that fits a field plus overflow parcels.
Imports System.Data.Entity
Imports DocuProCommon
Imports DocuProCommon.Core.Attributes
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Reports.Criteria
Imports DocuProCommon.Reports.Enums
Imports DocuProCommon.Reports.POCO
Imports DocuProCommon.POCO
Imports DocuProCommon.Reports.Interfaces
Imports SoldaZa.Data
Imports MoreLinq

Namespace DAL

Partial Public Class ReportsDal
    ''' <summary>
    ''' Strict upper bound on the main parcel string length in _FormatPT55Parcel; a built string
    ''' must be shorter than this.
    ''' </summary>
    Private Const parcel_field_max_chars As Integer = 50

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Performance)>
    Public Function GetReceiptReportPaymentSummary(receiptID As Integer, isPOA As Boolean) As PaymentSummary
        Dim summary As New PaymentSummary
        Dim receiptTypeString As String = ReceiptTypes.Currency.ToString
        Dim paymentTypeString As String = PaymentTypes.Unspecified.ToString
        Dim totalChangeValue As String = DocuProCommon.TransactionTypes.Change
        Using context = New DocuProDataContext(_connectionString)
            If isPOA = True Then
                ' Rows whose Void is null or false are kept; a null Amount counts as 0.
                Dim queryResults = (From te In context.TransactionEntities Where te.ReceiptId = receiptID And (te.Void.HasValue = False OrElse te.Void.Value = False) Select te.TransactionType, Amount = If(te.Amount.HasValue, CDbl(te.Amount.Value), 0.0), Change = 0).ToList

                ' In the POA branch, fees keep their negative sign (-5 and -2 give -7) and change
                ' is always 0.
                summary.Fees = queryResults.Where(Function(item) item.Amount < 0).Sum(Function(item) item.Amount)
                summary.Received = queryResults.Where(Function(item) item.Amount >= 0).Sum(Function(item) item.Amount)
                summary.Change = 0D

            Else
                Dim queryResults = (From te In context.TransactionEntities Where te.ReceiptId = receiptID And (te.Void.HasValue = False OrElse te.Void.Value = False) Select te.PaymentType, te.TransactionType, Amount = If(te.Amount.HasValue, CDbl(te.Amount.Value), 0.0), Change = 0).ToList

                ' Here fees are negated to a positive total, so -5 and -2 give 7.
                summary.Fees = queryResults.Where(Function(item) item.Amount < 0).Sum(Function(item) item.Amount) * -1.0
                summary.Received = queryResults.Where(Function(item) item.Amount >= 0).Sum(Function(item) item.Amount)
                ' Change rows are matched on the literal "Change". A non-negative change amount is
                ' also counted in Received, because Received sums every non-negative row.
                summary.Change = queryResults.Where(Function(item) item.TransactionType = "Change").Sum(Function(item) item.Amount)
            End If


        End Using
        Return summary
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Performance)>
    Public Function GetFeeAndReceptionReportDocumentIds(criteria As FeeAndReceptionReportCriteria(Of FeeAndReceptionReportIntermediateItem)) As List(Of Integer)
        ' A flag is true only when the list is non-null and non-empty; both flags shape the base
        ' query.
        Dim useClassIds As Boolean = criteria.RestrictByClasses IsNot Nothing AndAlso criteria.RestrictByClasses.Any
        Dim useInstrumentGroupIds As Boolean = criteria.RestrictByInstrumentGroups IsNot Nothing AndAlso criteria.RestrictByInstrumentGroups.Any
        Using context As New DocuProDataContext(_connectionString)
            Dim results = _BuildFeeAndReceptionReportQuery(useClassIds, useInstrumentGroupIds, context)
            ' Without criteria, every row from the base query is used.
            If criteria.HasCriteria() Then
                results = results.Where(criteria.ToExpression)
            End If

            ' Rows are collapsed to one per document, and the ids are then sorted ascending.
            Dim documentIds As List(Of Integer) = results.DistinctBy(Function(queryResult) queryResult.DocumentId).OrderBy(Function(item) item.DocumentId).Select(Function(result) result.DocumentId).ToList
            Return documentIds
        End Using
    End Function

    <ExcludeFromCodeCoverage(ExcludeFromCodeCoverageReasons.Performance)>
    Public Function GetFeeAndReceptionReportDocuments(criteria As FeeAndReceptionReportCriteria(Of FeeAndReceptionReportIntermediateItem), documentIds As List(Of Integer)) As List(Of FeeAndReceptionReportIntermediateItem)
        Using context As New DocuProDataContext(_connectionString)
            Dim results As IQueryable(Of FeeAndReceptionReportIntermediateItem) = _BuildMainFeeAndReceptionReportQuery(context, documentIds)
            ' Any other SortOrder value leaves the query unordered.
            If criteria.SortOrder = FeeAndReceptionReportSortOrder.BookAndPage Then
                results = results.OrderBy(Function(result) result.BookOrder).ThenBy(Function(result) result.PageOrder).ThenBy(Function(result) result.DocumentNumber)
            ElseIf criteria.SortOrder = FeeAndReceptionReportSortOrder.DocNumber Then
                results = results.OrderBy(Function(result) result.DocumentNumber)
            ElseIf criteria.SortOrder = FeeAndReceptionReportSortOrder.RecordOrder Then
                results = results.OrderBy(Function(result) result.RecordDateTime).ThenBy(Function(result) result.DocumentNumber)
            End If
            ' DistinctBy keeps the first item per document, so which duplicate survives depends on
            ' the sort above.
            Dim documents As List(Of FeeAndReceptionReportIntermediateItem) = results.DistinctBy(Function(queryResult) queryResult.DocumentId).ToList
            Return documents
        End Using
    End Function

    Private Function _FormatPT55Parcel(parcelNumbers As String) As PT55ParcelResult
        Dim result As New PT55ParcelResult
        Dim parcelList As List(Of String) = parcelNumbers.Split(";"c).ToList
        ' Strings of 50 characters or fewer are returned unchanged with no additional parcels.
        If parcelNumbers.Length > parcel_field_max_chars Then
            parcelNumbers = String.Empty
            For Each parcel In parcelList
                ' For the first parcel "123", temp is "; 123", and the trim below turns it into
                ' "123". The next parcel "456" gives "123; 456".
                Dim temp = String.Format("{0}; {1}", parcelNumbers, parcel.Trim)
                ' Once one parcel overflows, every later parcel also goes to AdditionalParcels,
                ' even a short one that would still fit.
                If result.AdditionalParcels.Any = False AndAlso temp.Length < parcel_field_max_chars Then
                    parcelNumbers = temp
                    parcelNumbers = parcelNumbers.TrimStart(";").Trim
                Else
                    result.AdditionalParcels.Add(New AssessorNumber With {.Number = parcel.Trim})
                End If
            Next parcel
        End If
        result.MainParcelString = parcelNumbers
        Return result
    End Function


End Class

End Namespace
